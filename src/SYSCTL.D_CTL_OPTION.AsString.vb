Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL

    Partial Structure D_CTL_OPTION
        Implements IMasterfileRetriever

        ''' <summary>
        '''retrieve the contents of the buffer as a string.
        ''' </summary>
        Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Each branch either sets the result or throws, so the final Return never sees it
            ' unset.
            Dim rstring As String
            ' The format code is trimmed and uppercased before matching, so " qdbi" selects the
            ' same layout as "QDBI". Every other code, including an empty one, falls to the second
            ' layout.
            Select Case Trim(UCase(DataFormatString))
                ' The QDBI branch fills sQDBIInt and the other branch fills sHPInt, so a call
                ' touches only one of the two buffers. The buffer it does not pick keeps whatever
                ' an earlier call left in it.
                Case "QDBI"
                    ' One Try covers every field assignment and the final AsString call. A failure
                    ' at any point, such as an index past the end of MiscFlags20, lands in the
                    ' single Catch below. Fields assigned before the failure stay in sQDBIInt.
                    Try
                        ' The buffer is a field of this structure, so each call writes over what
                        ' the previous call left in it.
                        With sQDBIInt
                            ' Every text field follows one rule. A value is right-padded with
                            ' spaces to the field width, and Nothing becomes that many spaces. No
                            ' field is ever skipped, so later fields keep their offsets. For
                            ' example, "ADMIN" in this 8-wide field becomes "ADMIN" followed by
                            ' three spaces.
                            If Not (Me.UserUser Is Nothing) Then
                                ' PadRight only lengthens. A value longer than the width reaches
                                ' VBStrToHPStr at full length, with the width passed as a separate
                                ' argument.
                                .UserUser = CType(VBStrToHPStr(Me.UserUser.PadRight(8), 8), Char())
                            Else
                                ' Space(8) produces the same eight characters that PadRight(8)
                                ' gives a short value. A missing user name and a present one
                                ' therefore hand VBStrToHPStr input of the same length.
                                .UserUser = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' UserAcct is tested on its own, so UserUser can be Nothing while
                            ' UserAcct carries text, or the reverse. Each field ends as spaces or
                            ' as padded text without regard to its neighbour.
                            If Not (Me.UserAcct Is Nothing) Then
                                ' For example, a seven-character account name gains one trailing
                                ' space from PadRight(8), and an eight-character name passes
                                ' through unchanged.
                                .UserAcct = CType(VBStrToHPStr(Me.UserAcct.PadRight(8), 8), Char())
                            Else
                                .UserAcct = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' Filler1 is read from the structure like any other member. Whatever
                            ' text a caller leaves in it is written into this record and is not
                            ' replaced with blanks.
                            If Not (Me.Filler1 Is Nothing) Then
                                ' Filler1 is 24 wide in this layout and 14 in the other, so the
                                ' two layouts are not interchangeable.
                                .Filler1 = CType(VBStrToHPStr(Me.Filler1.PadRight(24), 24), Char())
                            Else
                                ' Twenty-four spaces keep the filler span at its full QDBI width
                                ' when the member is Nothing.
                                .Filler1 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' CtloptId is 16 wide in both layouts, and UserUser and UserAcct are 8
                            ' wide in both. Among the text fields the two layouts share, only
                            ' Filler1 and AuditId change width.
                            If Not (Me.CtloptId Is Nothing) Then
                                ' A seven-character id, for instance, gets nine trailing spaces to
                                ' reach 16.
                                .CtloptId = CType(VBStrToHPStr(Me.CtloptId.PadRight(16), 16), Char())
                            Else
                                .CtloptId = CType(VBStrToHPStr(Space(16), 16), Char())
                            End If
                            ' For instance, a six-character AuditId gains two spaces here. The
                            ' same value is already longer than the width the other layout gives
                            ' this field.
                            If Not (Me.AuditId Is Nothing) Then
                                ' AuditId is 8 wide here but 4 in the other layout.
                                .AuditId = CType(VBStrToHPStr(Me.AuditId.PadRight(8), 8), Char())
                            Else
                                .AuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' In this layout the audit date and time use the unsigned-number
                            ' conversions. The other layout uses the COMP conversions.
                            .AuditDate = CType(VBDateToHPUnsignedNum(Me.AuditDate), Char())
                            ' Unlike the text fields, AuditDate and AuditTime get no Nothing test
                            ' in this branch. Each value goes straight to its conversion, so how a
                            ' missing date or time comes out rests with VBDateToHPUnsignedNum and
                            ' VarToHPUnsignedNum.
                            .AuditTime = CType(VarToHPUnsignedNum(Me.AuditTime, 8UI, 0), Char())
                            ' MiscFlags20 is read at indexes 0 through 19 and written to the
                            ' numbered fields 1 through 20. The array must hold at least 20
                            ' entries. A shorter array, or one that is Nothing, throws and ends in
                            ' the Catch below. Each flag is one character wide, and PadRight does
                            ' not shorten a longer entry.
                            If Not (Me.MiscFlags20(0) Is Nothing) Then
                                ' A flag of "Y" passes through PadRight(1) unchanged. A Nothing
                                ' element becomes a single space, so every flag position is filled
                                ' even when the caller set only some of the elements.
                                .MiscFlags20_1 = CType(VBStrToHPStr(Me.MiscFlags20(0).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_1 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(1) Is Nothing) Then
                                .MiscFlags20_2 = CType(VBStrToHPStr(Me.MiscFlags20(1).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_2 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(2) Is Nothing) Then
                                .MiscFlags20_3 = CType(VBStrToHPStr(Me.MiscFlags20(2).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_3 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(3) Is Nothing) Then
                                .MiscFlags20_4 = CType(VBStrToHPStr(Me.MiscFlags20(3).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_4 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(4) Is Nothing) Then
                                .MiscFlags20_5 = CType(VBStrToHPStr(Me.MiscFlags20(4).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_5 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Each element is tested for Nothing on its own. With only element 5
                            ' set, for example, MiscFlags20_6 carries its character and the other
                            ' nineteen flag fields get one space each.
                            If Not (Me.MiscFlags20(5) Is Nothing) Then
                                .MiscFlags20_6 = CType(VBStrToHPStr(Me.MiscFlags20(5).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_6 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(6) Is Nothing) Then
                                .MiscFlags20_7 = CType(VBStrToHPStr(Me.MiscFlags20(6).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_7 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(7) Is Nothing) Then
                                .MiscFlags20_8 = CType(VBStrToHPStr(Me.MiscFlags20(7).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_8 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(8) Is Nothing) Then
                                .MiscFlags20_9 = CType(VBStrToHPStr(Me.MiscFlags20(8).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_9 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(9) Is Nothing) Then
                                .MiscFlags20_10 = CType(VBStrToHPStr(Me.MiscFlags20(9).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_10 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Element 10 fills MiscFlags20_11. The index stays one below the field
                            ' number throughout, and any change that breaks that step would shift
                            ' every later flag.
                            If Not (Me.MiscFlags20(10) Is Nothing) Then
                                .MiscFlags20_11 = CType(VBStrToHPStr(Me.MiscFlags20(10).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_11 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(11) Is Nothing) Then
                                .MiscFlags20_12 = CType(VBStrToHPStr(Me.MiscFlags20(11).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_12 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(12) Is Nothing) Then
                                .MiscFlags20_13 = CType(VBStrToHPStr(Me.MiscFlags20(12).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_13 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(13) Is Nothing) Then
                                .MiscFlags20_14 = CType(VBStrToHPStr(Me.MiscFlags20(13).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_14 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(14) Is Nothing) Then
                                .MiscFlags20_15 = CType(VBStrToHPStr(Me.MiscFlags20(14).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_15 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(15) Is Nothing) Then
                                .MiscFlags20_16 = CType(VBStrToHPStr(Me.MiscFlags20(15).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_16 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(16) Is Nothing) Then
                                .MiscFlags20_17 = CType(VBStrToHPStr(Me.MiscFlags20(16).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_17 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(17) Is Nothing) Then
                                .MiscFlags20_18 = CType(VBStrToHPStr(Me.MiscFlags20(17).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_18 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(18) Is Nothing) Then
                                .MiscFlags20_19 = CType(VBStrToHPStr(Me.MiscFlags20(18).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_19 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Index 19 is the last element read, which is why the array needs 20
                            ' entries. Any entries past index 19 are ignored.
                            If Not (Me.MiscFlags20(19) Is Nothing) Then
                                .MiscFlags20_20 = CType(VBStrToHPStr(Me.MiscFlags20(19).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_20 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' CtlParms is handled like the identity fields. A value under 80
                            ' characters is padded, so a 30-character parameter string gets 50
                            ' trailing spaces.
                            If Not (Me.CtlParms Is Nothing) Then
                                ' CtlParms and CtlParmsRfu are the widest fields in both layouts,
                                ' 80 characters each.
                                .CtlParms = CType(VBStrToHPStr(Me.CtlParms.PadRight(80), 80), Char())
                            Else
                                .CtlParms = CType(VBStrToHPStr(Space(80), 80), Char())
                            End If
                            ' CtlParmsRfu is tested separately from CtlParms. Either one may be
                            ' Nothing and become 80 spaces while the other holds text.
                            If Not (Me.CtlParmsRfu Is Nothing) Then
                                .CtlParmsRfu = CType(VBStrToHPStr(Me.CtlParmsRfu.PadRight(80), 80), Char())
                            Else
                                .CtlParmsRfu = CType(VBStrToHPStr(Space(80), 80), Char())
                            End If
                            ' SeqNo is written only in this layout. The other branch never reads
                            ' Me.SeqNo.
                            .SeqNo = CType(VarToHPUnsignedNum(Me.SeqNo, 4UI, 0), Char())
                        End With
                        ' The text fields here take 244 characters: 8 + 8 + 24 + 16 + 8, then
                        ' twenty one-character flags, then 80 + 80. The date, time and sequence
                        ' number come on top of that.
                        rstring = sQDBIInt.AsString
                    Catch e As Exception
                        ' The message box appears before the exception is raised again, so the
                        ' caller does not see the failure until the box is dismissed.
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        ' The new exception carries the original message and stack trace only as
                        ' text. The original exception is not attached as InnerException, so
                        ' callers lose its type.
                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
                ' This layout adds the Uc fields and Filler2, which the QDBI layout lacks, and it
                ' writes no SeqNo.
                Case Else
                    ' This Try has the same shape as the first. An exception from any field, from
                    ' the flag array or from the final AsString call reaches its Catch, and fields
                    ' already written stay in sHPInt.
                    Try
                        ' No format code is rejected, so an unrecognised code produces a record in
                        ' this layout and does not raise an error.
                        With sHPInt
                            ' UserUser and UserAcct keep the same 8-character width and Nothing
                            ' handling as in the QDBI branch, so these two fields get the same
                            ' input to VBStrToHPStr in either layout.
                            If Not (Me.UserUser Is Nothing) Then
                                .UserUser = CType(VBStrToHPStr(Me.UserUser.PadRight(8), 8), Char())
                            Else
                                .UserUser = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If Not (Me.UserAcct Is Nothing) Then
                                .UserAcct = CType(VBStrToHPStr(Me.UserAcct.PadRight(8), 8), Char())
                            Else
                                .UserAcct = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' Take a 20-character Filler1 as an example. The QDBI branch pads it
                            ' to 24, but here it reaches VBStrToHPStr at 20 characters with a
                            ' width of 14.
                            If Not (Me.Filler1 Is Nothing) Then
                                .Filler1 = CType(VBStrToHPStr(Me.Filler1.PadRight(14), 14), Char())
                            Else
                                .Filler1 = CType(VBStrToHPStr(Space(14), 14), Char())
                            End If
                            ' CtloptId keeps its 16-character width from the QDBI branch, so the
                            ' same value gets the same padding in both.
                            If Not (Me.CtloptId Is Nothing) Then
                                .CtloptId = CType(VBStrToHPStr(Me.CtloptId.PadRight(16), 16), Char())
                            Else
                                .CtloptId = CType(VBStrToHPStr(Space(16), 16), Char())
                            End If
                            ' UcUserUser, UcUserAcct and UcCtloptId use the same widths as
                            ' UserUser, UserAcct and CtloptId: 8, 8 and 16.
                            If Not (Me.UcUserUser Is Nothing) Then
                                ' UcUserUser is read from its own member, and nothing here copies
                                ' it from UserUser or derives it from that field. A caller who
                                ' sets only UserUser gets eight spaces in this field.
                                .UcUserUser = CType(VBStrToHPStr(Me.UcUserUser.PadRight(8), 8), Char())
                            Else
                                .UcUserUser = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' UcUserAcct is likewise independent of UserAcct and needs its own
                            ' value to be anything but blanks.
                            If Not (Me.UcUserAcct Is Nothing) Then
                                .UcUserAcct = CType(VBStrToHPStr(Me.UcUserAcct.PadRight(8), 8), Char())
                            Else
                                .UcUserAcct = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' Filler2 repeats Filler1's width of 14 and sits between the two
                            ' groups of identity fields.
                            If Not (Me.Filler2 Is Nothing) Then
                                ' A Nothing Filler2 gives 14 spaces, matching the Space(14) used
                                ' for Filler1 above.
                                .Filler2 = CType(VBStrToHPStr(Me.Filler2.PadRight(14), 14), Char())
                            Else
                                .Filler2 = CType(VBStrToHPStr(Space(14), 14), Char())
                            End If
                            ' UcCtloptId does not follow CtloptId either. If a caller sets
                            ' CtloptId alone, this field is still written as 16 spaces.
                            If Not (Me.UcCtloptId Is Nothing) Then
                                .UcCtloptId = CType(VBStrToHPStr(Me.UcCtloptId.PadRight(16), 16), Char())
                            Else
                                .UcCtloptId = CType(VBStrToHPStr(Space(16), 16), Char())
                            End If
                            If Not (Me.AuditId Is Nothing) Then
                                ' This 4-wide AuditId is half the QDBI width. A value padded for
                                ' one layout does not fit the other.
                                .AuditId = CType(VBStrToHPStr(Me.AuditId.PadRight(4), 4), Char())
                            Else
                                ' A missing AuditId becomes four spaces here, against eight in the
                                ' QDBI branch.
                                .AuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' As in the QDBI branch, AuditDate has no Nothing test. It goes
                            ' straight to VBDateToCOMP, and the result is converted to a Char
                            ' array like the text fields.
                            .AuditDate = CType(VBDateToCOMP(Me.AuditDate), Char())
                            ' AuditTime gets the same 8 and 0 arguments as in the QDBI layout,
                            ' only through the COMP conversion.
                            .AuditTime = CType(VarToCOMP(Me.AuditTime, 8UI, 0), Char())
                            ' The flag handling below matches the QDBI branch element for element.
                            ' The same 20-entry requirement on MiscFlags20 holds here, and a short
                            ' array throws into this branch's Catch.
                            If Not (Me.MiscFlags20(0) Is Nothing) Then
                                .MiscFlags20_1 = CType(VBStrToHPStr(Me.MiscFlags20(0).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_1 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(1) Is Nothing) Then
                                .MiscFlags20_2 = CType(VBStrToHPStr(Me.MiscFlags20(1).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_2 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(2) Is Nothing) Then
                                .MiscFlags20_3 = CType(VBStrToHPStr(Me.MiscFlags20(2).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_3 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(3) Is Nothing) Then
                                .MiscFlags20_4 = CType(VBStrToHPStr(Me.MiscFlags20(3).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_4 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(4) Is Nothing) Then
                                .MiscFlags20_5 = CType(VBStrToHPStr(Me.MiscFlags20(4).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_5 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(5) Is Nothing) Then
                                .MiscFlags20_6 = CType(VBStrToHPStr(Me.MiscFlags20(5).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_6 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(6) Is Nothing) Then
                                .MiscFlags20_7 = CType(VBStrToHPStr(Me.MiscFlags20(6).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_7 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(7) Is Nothing) Then
                                .MiscFlags20_8 = CType(VBStrToHPStr(Me.MiscFlags20(7).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_8 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(8) Is Nothing) Then
                                .MiscFlags20_9 = CType(VBStrToHPStr(Me.MiscFlags20(8).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_9 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(9) Is Nothing) Then
                                .MiscFlags20_10 = CType(VBStrToHPStr(Me.MiscFlags20(9).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_10 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Element 10 lands in MiscFlags20_11 here as well, so both layouts
                            ' place a given flag element at the same numbered field.
                            If Not (Me.MiscFlags20(10) Is Nothing) Then
                                .MiscFlags20_11 = CType(VBStrToHPStr(Me.MiscFlags20(10).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_11 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(11) Is Nothing) Then
                                .MiscFlags20_12 = CType(VBStrToHPStr(Me.MiscFlags20(11).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_12 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(12) Is Nothing) Then
                                .MiscFlags20_13 = CType(VBStrToHPStr(Me.MiscFlags20(12).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_13 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(13) Is Nothing) Then
                                .MiscFlags20_14 = CType(VBStrToHPStr(Me.MiscFlags20(13).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_14 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(14) Is Nothing) Then
                                .MiscFlags20_15 = CType(VBStrToHPStr(Me.MiscFlags20(14).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_15 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(15) Is Nothing) Then
                                .MiscFlags20_16 = CType(VBStrToHPStr(Me.MiscFlags20(15).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_16 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(16) Is Nothing) Then
                                .MiscFlags20_17 = CType(VBStrToHPStr(Me.MiscFlags20(16).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_17 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(17) Is Nothing) Then
                                .MiscFlags20_18 = CType(VBStrToHPStr(Me.MiscFlags20(17).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_18 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Not (Me.MiscFlags20(18) Is Nothing) Then
                                .MiscFlags20_19 = CType(VBStrToHPStr(Me.MiscFlags20(18).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_19 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Index 19 also closes the flags in this branch. After it only
                            ' CtlParms and CtlParmsRfu remain to be filled.
                            If Not (Me.MiscFlags20(19) Is Nothing) Then
                                .MiscFlags20_20 = CType(VBStrToHPStr(Me.MiscFlags20(19).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_20 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' CtlParms keeps its 80-character width here, so a parameter string
                            ' gets the same padding in either layout.
                            If Not (Me.CtlParms Is Nothing) Then
                                .CtlParms = CType(VBStrToHPStr(Me.CtlParms.PadRight(80), 80), Char())
                            Else
                                .CtlParms = CType(VBStrToHPStr(Space(80), 80), Char())
                            End If
                            If Not (Me.CtlParmsRfu Is Nothing) Then
                                .CtlParmsRfu = CType(VBStrToHPStr(Me.CtlParmsRfu.PadRight(80), 80), Char())
                            Else
                                ' When both CtlParms and CtlParmsRfu are Nothing, they alone
                                ' supply 160 spaces, well over half the text characters this
                                ' layout writes.
                                .CtlParmsRfu = CType(VBStrToHPStr(Space(80), 80), Char())
                            End If
                        End With
                        ' The text fields in this layout take 276 characters: 8 + 8 + 14 + 16 + 8
                        ' + 8 + 14 + 16 + 4, then twenty flags, then 80 + 80. The date and time
                        ' come on top of that.
                        rstring = sHPInt.AsString
                    Catch e As Exception
                        ' This text is the same as the QDBI branch's message, so the box does not
                        ' say which layout was being built when the failure happened.
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        ' The thrown message is built from the same pieces as the box, so the
                        ' exception and the box the user saw carry identical details.
                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
            End Select
            ' rstring holds the text from whichever buffer was filled, sQDBIInt.AsString or
            ' sHPInt.AsString. Its length depends on that layout: 244 or 276 text characters plus
            ' the converted numeric fields.
            Return rstring
        End Function 'AsString


    End Structure 'D_CTL_OPTION

End Class 'SYSCTL
