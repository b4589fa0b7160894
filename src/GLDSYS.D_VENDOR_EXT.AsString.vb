Option Explicit On
Option Strict On

Imports System.Data.OleDb
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices


Partial Public Class GLDSYS

    Partial Public Structure D_VENDOR_EXT
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Masterfilereader implementation"

        ''' <summary>
        ''' Implementation of IMasterfileRetriever.AsString()
        ''' </summary>
        ''' <param name="DataFormatString">The database DataFormatString</param>
        ''' <returns>Fixed position format string representing the object.</returns>


        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString

            ' The newer layout is chosen only by the text "QDBI", in any letter case and with
            ' surrounding blanks trimmed. Every other value, empty included, falls to the legacy
            ' layout. The two layouts differ in four ways: VeeDist width, the presence of VeeDiNo,
            ' VeeAuditId width, and how the audit date and time are encoded. All other fields
            ' share the same widths and order.
            Select Case Trim(UCase(DataFormatString))
                ' Only this branch writes sQDBIInt and only the Case Else branch writes sHPInt, so
                ' each call fills exactly one of the two buffers. The other buffer keeps whatever
                ' the last call in its own layout put there.
                Case "QDBI"
                    ' The Try covers every field write and also the final call to
                    ' sQDBIInt.AsString. A failure while rendering the buffer is therefore
                    ' reported the same way as a failure while filling it.
                    Try
                        ' Assignments through this With go straight into the instance's sQDBIInt
                        ' member, so AsString changes that member as a side effect. If a step
                        ' throws, the fields assigned before it keep their new values and the
                        ' later ones keep their earlier ones.
                        With Me.sQDBIInt
                            ' VeeDist
                            If Me.VeeDist IsNot Nothing Then
                                ' In this layout VeeDist is 3 wide and goes through InflateString
                                ' with "0" rather than VBStrToHPStr. The legacy layout writes it 2
                                ' wide as plain text. PadRight only lengthens, so a value longer
                                ' than 3 reaches InflateString at its full length.
                                .VeeDist = CType(InflateString(Me.VeeDist.PadRight(3), 3, "0", False), Char())
                            Else
                                ' Nothing is passed through the same call as three blanks, so a
                                ' Nothing VeeDist and an empty one produce the same field.
                                .VeeDist = CType(InflateString(Space(3), 3, "0", False), Char())
                            End If
                            ' VeeNo
                            If Me.VeeNo IsNot Nothing Then
                                ' Each text field follows one pattern: pad to the field width,
                                ' then convert at that width. For example, "123" for VeeNo becomes
                                ' "123" followed by three blanks. A Nothing value is replaced by
                                ' blanks of the same width, so Nothing and "" give identical
                                ' output and every later field keeps its fixed position.
                                .VeeNo = CType(VBStrToHPStr(Me.VeeNo.PadRight(6), 6), Char())
                            Else
                                ' With VeeNo Nothing, VBStrToHPStr receives six blanks. The text
                                ' widths passed so far total 9: 3 for VeeDist and 6 here.
                                .VeeNo = CType(VBStrToHPStr(Space(6), 6), Char())
                            End If
                            ' VeeBankTrType
                            If Me.VeeBankTrType IsNot Nothing Then
                                ' A one-letter type such as "A" is passed as "A" plus one blank. A
                                ' value of three or more characters is not cut, because PadRight
                                ' never shortens, so its full length reaches VBStrToHPStr.
                                .VeeBankTrType = CType(VBStrToHPStr(Me.VeeBankTrType.PadRight(2), 2), Char())
                            Else
                                ' A Nothing type gives two blanks. Text widths so far total 11:
                                ' VeeDist 3, VeeNo 6 and this field 2.
                                .VeeBankTrType = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' VeeBankAbaNo
                            If Me.VeeBankAbaNo IsNot Nothing Then
                                ' The bank transfer fields appear in the same order in both
                                ' layouts: type 2 wide, ABA number 10, account number 18, then the
                                ' RFU flag 2.
                                .VeeBankAbaNo = CType(VBStrToHPStr(Me.VeeBankAbaNo.PadRight(10), 10), Char())
                            Else
                                ' Ten blanks stand in for a Nothing ABA number, and the text
                                ' widths so far reach 21.
                                .VeeBankAbaNo = CType(VBStrToHPStr(Space(10), 10), Char())
                            End If
                            ' VeeBankAcctNo
                            If Me.VeeBankAcctNo IsNot Nothing Then
                                ' A 9-character account number gains 9 trailing blanks to reach
                                ' 18. PadRight only appends, so the characters already in the
                                ' value, including any leading zeros, are passed as they are.
                                .VeeBankAcctNo = CType(VBStrToHPStr(Me.VeeBankAcctNo.PadRight(18), 18), Char())
                            Else
                                ' After the account number the text widths total 21 + 18 = 39.
                                .VeeBankAcctNo = CType(VBStrToHPStr(Space(18), 18), Char())
                            End If
                            ' VeeBankRfuFlag
                            If Me.VeeBankRfuFlag IsNot Nothing Then
                                ' Only Nothing is special-cased here, as in every text field of
                                ' this method. A value made of blanks is passed unchanged, so "  "
                                ' and Nothing produce the same two characters.
                                .VeeBankRfuFlag = CType(VBStrToHPStr(Me.VeeBankRfuFlag.PadRight(2), 2), Char())
                            Else
                                ' The bank flag closes the bank group, and the text widths so far
                                ' total 39 + 2 = 41.
                                .VeeBankRfuFlag = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' VeeContactName_1
                            If Me.VeeContactName(0) IsNot Nothing Then
                                ' Only the element is checked for Nothing, not the array itself. A
                                ' Nothing VeeContactName array, or one with fewer than 3 elements,
                                ' throws and is reported by the Catch below. The same holds for
                                ' the title, department, e-mail and web page arrays, which must
                                ' each hold at least 3 elements.
                                .VeeContactName_1 = CType(VBStrToHPStr(Me.VeeContactName(0).PadRight(30), 30), Char())
                            Else
                                ' An empty or Nothing first name yields 30 blanks. The three name
                                ' slots follow 41 characters of earlier text.
                                .VeeContactName_1 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactName_2
                            If Me.VeeContactName(1) IsNot Nothing Then
                                ' A 12-character name gains 18 trailing blanks to make 30.
                                .VeeContactName_2 = CType(VBStrToHPStr(Me.VeeContactName(1).PadRight(30), 30), Char())
                            Else
                                .VeeContactName_2 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactName_3
                            If Me.VeeContactName(2) IsNot Nothing Then
                                ' Index 2 is the highest name index read. That is why the array
                                ' needs three elements, and any elements past index 2 are ignored.
                                .VeeContactName_3 = CType(VBStrToHPStr(Me.VeeContactName(2).PadRight(30), 30), Char())
                            Else
                                ' After the three names the text widths total 41 + 90 = 131.
                                .VeeContactName_3 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactTitle_1
                            If Me.VeeContactTitle(0) IsNot Nothing Then
                                ' Titles and departments are 30 wide like the names, so the nine
                                ' name, title and department slots take 270 characters.
                                .VeeContactTitle_1 = CType(VBStrToHPStr(Me.VeeContactTitle(0).PadRight(30), 30), Char())
                            Else
                                .VeeContactTitle_1 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactTitle_2
                            If Me.VeeContactTitle(1) IsNot Nothing Then
                                ' Slots are filled one to one from the array indexes. A title at
                                ' index 1 always lands in the second title field, even when index
                                ' 0 is Nothing and the first field is blank. Gaps are not closed
                                ' up.
                                .VeeContactTitle_2 = CType(VBStrToHPStr(Me.VeeContactTitle(1).PadRight(30), 30), Char())
                            Else
                                .VeeContactTitle_2 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactTitle_3
                            If Me.VeeContactTitle(2) IsNot Nothing Then
                                ' As with the names, only indexes 0 to 2 of VeeContactTitle are
                                ' read.
                                .VeeContactTitle_3 = CType(VBStrToHPStr(Me.VeeContactTitle(2).PadRight(30), 30), Char())
                            Else
                                ' After the third title the text widths total 131 + 90 = 221.
                                .VeeContactTitle_3 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactDept_1
                            If Me.VeeContactDept(0) IsNot Nothing Then
                                ' Each group reads its own array: departments come from
                                ' VeeContactDept, not the title array. The arrays may differ in
                                ' length as long as each reaches the index its group reads.
                                .VeeContactDept_1 = CType(VBStrToHPStr(Me.VeeContactDept(0).PadRight(30), 30), Char())
                            Else
                                .VeeContactDept_1 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactDept_2
                            If Me.VeeContactDept(1) IsNot Nothing Then
                                .VeeContactDept_2 = CType(VBStrToHPStr(Me.VeeContactDept(1).PadRight(30), 30), Char())
                            Else
                                ' A Nothing second department gives 30 blanks, the same as an
                                ' empty one.
                                .VeeContactDept_2 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactDept_3
                            If Me.VeeContactDept(2) IsNot Nothing Then
                                .VeeContactDept_3 = CType(VBStrToHPStr(Me.VeeContactDept(2).PadRight(30), 30), Char())
                            Else
                                ' After the third department the text widths total 221 + 90 = 311.
                                .VeeContactDept_3 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactPhone_1
                            If Me.VeeContactPhone(0) IsNot Nothing Then
                                ' The phone slots read indexes 0 to 17, so VeeContactPhone must
                                ' hold at least 18 elements. Each slot is 24 wide, which makes 432
                                ' characters for the group.
                                .VeeContactPhone_1 = CType(VBStrToHPStr(Me.VeeContactPhone(0).PadRight(24), 24), Char())
                            Else
                                ' A Nothing first phone gives 24 blanks. The phone group follows
                                ' 311 characters of earlier text.
                                .VeeContactPhone_1 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_2
                            If Me.VeeContactPhone(1) IsNot Nothing Then
                                ' Characters such as dashes or brackets in a phone number are
                                ' kept. Only trailing blanks are added, for example 10 blanks
                                ' after a 14-character number.
                                .VeeContactPhone_2 = CType(VBStrToHPStr(Me.VeeContactPhone(1).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_2 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_3
                            If Me.VeeContactPhone(2) IsNot Nothing Then
                                .VeeContactPhone_3 = CType(VBStrToHPStr(Me.VeeContactPhone(2).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_3 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_4
                            If Me.VeeContactPhone(3) IsNot Nothing Then
                                .VeeContactPhone_4 = CType(VBStrToHPStr(Me.VeeContactPhone(3).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_4 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_5
                            If Me.VeeContactPhone(4) IsNot Nothing Then
                                .VeeContactPhone_5 = CType(VBStrToHPStr(Me.VeeContactPhone(4).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_5 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_6
                            If Me.VeeContactPhone(5) IsNot Nothing Then
                                .VeeContactPhone_6 = CType(VBStrToHPStr(Me.VeeContactPhone(5).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_6 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_7
                            If Me.VeeContactPhone(6) IsNot Nothing Then
                                .VeeContactPhone_7 = CType(VBStrToHPStr(Me.VeeContactPhone(6).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_7 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_8
                            If Me.VeeContactPhone(7) IsNot Nothing Then
                                .VeeContactPhone_8 = CType(VBStrToHPStr(Me.VeeContactPhone(7).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_8 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_9
                            If Me.VeeContactPhone(8) IsNot Nothing Then
                                .VeeContactPhone_9 = CType(VBStrToHPStr(Me.VeeContactPhone(8).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_9 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_10
                            If Me.VeeContactPhone(9) IsNot Nothing Then
                                ' The slot number runs one above the array index throughout the
                                ' group, so slot 10 reads index 9.
                                .VeeContactPhone_10 = CType(VBStrToHPStr(Me.VeeContactPhone(9).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_10 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_11
                            If Me.VeeContactPhone(10) IsNot Nothing Then
                                .VeeContactPhone_11 = CType(VBStrToHPStr(Me.VeeContactPhone(10).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_11 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_12
                            If Me.VeeContactPhone(11) IsNot Nothing Then
                                .VeeContactPhone_12 = CType(VBStrToHPStr(Me.VeeContactPhone(11).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_12 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_13
                            If Me.VeeContactPhone(12) IsNot Nothing Then
                                .VeeContactPhone_13 = CType(VBStrToHPStr(Me.VeeContactPhone(12).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_13 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_14
                            If Me.VeeContactPhone(13) IsNot Nothing Then
                                .VeeContactPhone_14 = CType(VBStrToHPStr(Me.VeeContactPhone(13).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_14 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_15
                            If Me.VeeContactPhone(14) IsNot Nothing Then
                                .VeeContactPhone_15 = CType(VBStrToHPStr(Me.VeeContactPhone(14).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_15 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_16
                            If Me.VeeContactPhone(15) IsNot Nothing Then
                                .VeeContactPhone_16 = CType(VBStrToHPStr(Me.VeeContactPhone(15).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_16 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_17
                            If Me.VeeContactPhone(16) IsNot Nothing Then
                                .VeeContactPhone_17 = CType(VBStrToHPStr(Me.VeeContactPhone(16).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_17 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_18
                            If Me.VeeContactPhone(17) IsNot Nothing Then
                                ' Index 17 is the last phone read, so any elements from index 18
                                ' on are ignored.
                                .VeeContactPhone_18 = CType(VBStrToHPStr(Me.VeeContactPhone(17).PadRight(24), 24), Char())
                            Else
                                ' After eighteen phones the text widths total 311 + 432 = 743.
                                .VeeContactPhone_18 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactEmail_1
                            If Me.VeeContactEmail(0) IsNot Nothing Then
                                ' E-mail and web page slots are 50 wide each, with three of each.
                                .VeeContactEmail_1 = CType(VBStrToHPStr(Me.VeeContactEmail(0).PadRight(50), 50), Char())
                            Else
                                ' E-mails follow 743 characters of earlier text, and a Nothing
                                ' first address gives 50 blanks.
                                .VeeContactEmail_1 = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' VeeContactEmail_2
                            If Me.VeeContactEmail(1) IsNot Nothing Then
                                ' A 20-character address gains 30 trailing blanks to fill 50.
                                .VeeContactEmail_2 = CType(VBStrToHPStr(Me.VeeContactEmail(1).PadRight(50), 50), Char())
                            Else
                                .VeeContactEmail_2 = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' VeeContactEmail_3
                            If Me.VeeContactEmail(2) IsNot Nothing Then
                                .VeeContactEmail_3 = CType(VBStrToHPStr(Me.VeeContactEmail(2).PadRight(50), 50), Char())
                            Else
                                ' After three addresses the text widths total 743 + 150 = 893.
                                .VeeContactEmail_3 = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' VeeContactWebPage_1
                            If Me.VeeContactWebPage(0) IsNot Nothing Then
                                .VeeContactWebPage_1 = CType(VBStrToHPStr(Me.VeeContactWebPage(0).PadRight(50), 50), Char())
                            Else
                                ' A Nothing first web page gives 50 blanks. Web pages follow 893
                                ' characters of earlier text.
                                .VeeContactWebPage_1 = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' VeeContactWebPage_2
                            If Me.VeeContactWebPage(1) IsNot Nothing Then
                                ' An address longer than 50 characters is passed at its full
                                ' length, because PadRight(50) leaves it unchanged.
                                .VeeContactWebPage_2 = CType(VBStrToHPStr(Me.VeeContactWebPage(1).PadRight(50), 50), Char())
                            Else
                                .VeeContactWebPage_2 = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' VeeContactWebPage_3
                            If Me.VeeContactWebPage(2) IsNot Nothing Then
                                .VeeContactWebPage_3 = CType(VBStrToHPStr(Me.VeeContactWebPage(2).PadRight(50), 50), Char())
                            Else
                                ' After three web pages the text widths total 893 + 150 = 1043.
                                .VeeContactWebPage_3 = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' VeeContactRfuFlag_1
                            If Me.VeeContactRfuFlag(0) IsNot Nothing Then
                                ' The RFU flags are 1 wide and read indexes 0 to 11, so
                                ' VeeContactRfuFlag must hold at least 12 elements. PadRight(1)
                                ' turns an empty string into a single blank.
                                .VeeContactRfuFlag_1 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(0).PadRight(1), 1), Char())
                            Else
                                ' A Nothing flag becomes a single blank, the same character an
                                ' empty string produces, so the output cannot tell them apart.
                                .VeeContactRfuFlag_1 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_2
                            If Me.VeeContactRfuFlag(1) IsNot Nothing Then
                                ' A flag of two or more characters is passed whole, because
                                ' PadRight(1) does nothing to it.
                                .VeeContactRfuFlag_2 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(1).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_2 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_3
                            If Me.VeeContactRfuFlag(2) IsNot Nothing Then
                                .VeeContactRfuFlag_3 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(2).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_3 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_4
                            If Me.VeeContactRfuFlag(3) IsNot Nothing Then
                                .VeeContactRfuFlag_4 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(3).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_4 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_5
                            If Me.VeeContactRfuFlag(4) IsNot Nothing Then
                                .VeeContactRfuFlag_5 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(4).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_5 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_6
                            If Me.VeeContactRfuFlag(5) IsNot Nothing Then
                                .VeeContactRfuFlag_6 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(5).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_6 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_7
                            If Me.VeeContactRfuFlag(6) IsNot Nothing Then
                                .VeeContactRfuFlag_7 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(6).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_7 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_8
                            If Me.VeeContactRfuFlag(7) IsNot Nothing Then
                                .VeeContactRfuFlag_8 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(7).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_8 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_9
                            If Me.VeeContactRfuFlag(8) IsNot Nothing Then
                                .VeeContactRfuFlag_9 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(8).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_9 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_10
                            If Me.VeeContactRfuFlag(9) IsNot Nothing Then
                                .VeeContactRfuFlag_10 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(9).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_10 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_11
                            If Me.VeeContactRfuFlag(10) IsNot Nothing Then
                                .VeeContactRfuFlag_11 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(10).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_11 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_12
                            If Me.VeeContactRfuFlag(11) IsNot Nothing Then
                                ' Index 11 is the last flag read, so any elements past it are
                                ' ignored.
                                .VeeContactRfuFlag_12 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(11).PadRight(1), 1), Char())
                            Else
                                ' After twelve 1-wide flags the text widths total 1043 + 12 =
                                ' 1055.
                                .VeeContactRfuFlag_12 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeRfu
                            If Me.VeeRfu IsNot Nothing Then
                                ' VeeRfu is a single string, not an array, so it has no
                                ' element-count requirement. It fills 50 characters.
                                .VeeRfu = CType(VBStrToHPStr(Me.VeeRfu.PadRight(50), 50), Char())
                            Else
                                ' After VeeRfu the text widths total 1105. The audit date and time
                                ' around the id go through converters, not text padding, so they
                                ' are left out of this count.
                                .VeeRfu = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' VeeAuditDate
                            .VeeAuditDate = CType(VBDateToHPUnsignedNum(Me.VeeAuditDate), Char())
                            ' VeeAuditId
                            If Me.VeeAuditId IsNot Nothing Then
                                ' VeeAuditId is 8 wide here and 4 wide in the legacy layout. The
                                ' audit date just above has no Nothing check and is encoded with
                                ' VBDateToHPUnsignedNum. The audit time below goes through
                                ' VarToHPUnsignedNum with the same arguments the legacy layout
                                ' passes to VarToCOMP.
                                .VeeAuditId = CType(VBStrToHPStr(Me.VeeAuditId.PadRight(8), 8), Char())
                            Else
                                ' A Nothing id gives 8 blanks, and the text widths so far total
                                ' 1105 + 8 = 1113.
                                .VeeAuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' VeeAuditTime
                            .VeeAuditTime = CType(VarToHPUnsignedNum(Me.VeeAuditTime, 8, 0), Char())
                            ' VeeAddtlCategory_1
                            If Me.VeeAddtlCategory(0) IsNot Nothing Then
                                ' VeeAddtlCategory must hold at least 9 elements, read at indexes
                                ' 0 to 8, and each category is 4 wide.
                                .VeeAddtlCategory_1 = CType(VBStrToHPStr(Me.VeeAddtlCategory(0).PadRight(4), 4), Char())
                            Else
                                ' Categories are the last group written. A 2-character code such
                                ' as "AB" gains two blanks to make 4.
                                .VeeAddtlCategory_1 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_2
                            If Me.VeeAddtlCategory(1) IsNot Nothing Then
                                ' A category of five or more characters is passed whole, because
                                ' PadRight(4) does not shorten it.
                                .VeeAddtlCategory_2 = CType(VBStrToHPStr(Me.VeeAddtlCategory(1).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_2 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_3
                            If Me.VeeAddtlCategory(2) IsNot Nothing Then
                                .VeeAddtlCategory_3 = CType(VBStrToHPStr(Me.VeeAddtlCategory(2).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_3 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_4
                            If Me.VeeAddtlCategory(3) IsNot Nothing Then
                                .VeeAddtlCategory_4 = CType(VBStrToHPStr(Me.VeeAddtlCategory(3).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_4 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_5
                            If Me.VeeAddtlCategory(4) IsNot Nothing Then
                                ' As in the other groups, slot 5 reads index 4, and a Nothing here
                                ' does not shift later categories forward.
                                .VeeAddtlCategory_5 = CType(VBStrToHPStr(Me.VeeAddtlCategory(4).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_5 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_6
                            If Me.VeeAddtlCategory(5) IsNot Nothing Then
                                .VeeAddtlCategory_6 = CType(VBStrToHPStr(Me.VeeAddtlCategory(5).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_6 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_7
                            If Me.VeeAddtlCategory(6) IsNot Nothing Then
                                .VeeAddtlCategory_7 = CType(VBStrToHPStr(Me.VeeAddtlCategory(6).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_7 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_8
                            If Me.VeeAddtlCategory(7) IsNot Nothing Then
                                .VeeAddtlCategory_8 = CType(VBStrToHPStr(Me.VeeAddtlCategory(7).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_8 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_9
                            If Me.VeeAddtlCategory(8) IsNot Nothing Then
                                ' Index 8 is the last category read, so any elements past it are
                                ' ignored.
                                .VeeAddtlCategory_9 = CType(VBStrToHPStr(Me.VeeAddtlCategory(8).PadRight(4), 4), Char())
                            Else
                                ' Nine categories of 4 add 36 to the earlier 1113.
                                .VeeAddtlCategory_9 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If


                            ' The buffer is filled in place through the With block and then
                            ' rendered by its own AsString. Every field written above is
                            ' overwritten on each call, so a Nothing input yields blanks rather
                            ' than a value left over from an earlier call. The text widths passed
                            ' above total 1149 characters, not counting the encoded audit date and
                            ' time.
                            Return Me.sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message box is shown before the rethrow, so the call waits here
                        ' until someone dismisses it. The caller then gets an ApplicationException
                        ' whose message carries the original message and stack trace as text. The
                        ' original exception is not attached as its inner exception, so its type
                        ' is not passed on.
                        Call MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' Any failure in the block above ends here and no partial record is
                        ' returned. That includes a Nothing array, an index past the end of an
                        ' array, or an error raised by a converter.
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' This is the legacy layout. It uses the same field order with VeeDiNo added after
                ' VeeNo, writes VeeDist 2 wide and VeeAuditId 4 wide, and encodes the audit date
                ' and time with VBDateToCOMP and VarToCOMP. It fills sHPInt instead of sQDBIInt.
                Case Else
                    ' As in the QDBI branch, the Try covers both the field writes and the final
                    ' call to sHPInt.AsString.
                    Try
                        ' Writes here go into the instance's sHPInt member. If a later step
                        ' throws, the fields assigned before it stay changed and the rest keep
                        ' their earlier values.
                        With Me.sHPInt
                            ' VeeDist
                            If Me.VeeDist IsNot Nothing Then
                                ' VeeDist is 2 wide here and converted as plain text, unlike the
                                ' 3-wide InflateString field in the QDBI layout.
                                .VeeDist = CType(VBStrToHPStr(Me.VeeDist.PadRight(2), 2), Char())
                            Else
                                ' A Nothing VeeDist gives two blanks here, against three in the
                                ' QDBI layout, so the text widths so far total 2.
                                .VeeDist = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' VeeNo
                            If Me.VeeNo IsNot Nothing Then
                                ' VeeNo is 6 wide in both layouts. Because VeeDist is one
                                ' character shorter here, the text widths after it total 8, not 9.
                                .VeeNo = CType(VBStrToHPStr(Me.VeeNo.PadRight(6), 6), Char())
                            Else
                                .VeeNo = CType(VBStrToHPStr(Space(6), 6), Char())
                            End If
                            ' VeeDiNo
                            If Me.VeeDiNo IsNot Nothing Then
                                ' VeeDiNo is written only in this layout; the QDBI branch never
                                ' reads it.
                                .VeeDiNo = CType(VBStrToHPStr(Me.VeeDiNo.PadRight(2), 2), Char())
                            Else
                                ' After VeeDiNo the text widths total 10. From here each later
                                ' field sits one character further along than in the QDBI layout:
                                ' 2 added for VeeDiNo less the 1 saved on VeeDist.
                                .VeeDiNo = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' VeeBankTrType
                            If Me.VeeBankTrType IsNot Nothing Then
                                .VeeBankTrType = CType(VBStrToHPStr(Me.VeeBankTrType.PadRight(2), 2), Char())
                            Else
                                ' After the transfer type the text widths total 12, against 11 in
                                ' the QDBI layout.
                                .VeeBankTrType = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' VeeBankAbaNo
                            If Me.VeeBankAbaNo IsNot Nothing Then
                                .VeeBankAbaNo = CType(VBStrToHPStr(Me.VeeBankAbaNo.PadRight(10), 10), Char())
                            Else
                                ' A Nothing ABA number gives ten blanks, and the text widths reach
                                ' 22.
                                .VeeBankAbaNo = CType(VBStrToHPStr(Space(10), 10), Char())
                            End If
                            ' VeeBankAcctNo
                            If Me.VeeBankAcctNo IsNot Nothing Then
                                ' As with every text field, a value longer than 18 reaches
                                ' VBStrToHPStr at its full length.
                                .VeeBankAcctNo = CType(VBStrToHPStr(Me.VeeBankAcctNo.PadRight(18), 18), Char())
                            Else
                                ' After the account number the text widths total 22 + 18 = 40.
                                .VeeBankAcctNo = CType(VBStrToHPStr(Space(18), 18), Char())
                            End If
                            ' VeeBankRfuFlag
                            If Me.VeeBankRfuFlag IsNot Nothing Then
                                .VeeBankRfuFlag = CType(VBStrToHPStr(Me.VeeBankRfuFlag.PadRight(2), 2), Char())
                            Else
                                ' The bank group ends at a total of 42, one more than the 41 of
                                ' the QDBI layout.
                                .VeeBankRfuFlag = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' VeeContactName_1
                            If Me.VeeContactName(0) IsNot Nothing Then
                                ' The array length rules match the QDBI branch: at least 3
                                ' elements for names, titles, departments, e-mails and web pages,
                                ' 18 for phones, 12 for RFU flags and 9 for categories. A shorter
                                ' or Nothing array throws into the Catch below.
                                .VeeContactName_1 = CType(VBStrToHPStr(Me.VeeContactName(0).PadRight(30), 30), Char())
                            Else
                                ' An empty or Nothing first name yields 30 blanks. The name slots
                                ' follow 42 characters of earlier text.
                                .VeeContactName_1 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactName_2
                            If Me.VeeContactName(1) IsNot Nothing Then
                                .VeeContactName_2 = CType(VBStrToHPStr(Me.VeeContactName(1).PadRight(30), 30), Char())
                            Else
                                .VeeContactName_2 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactName_3
                            If Me.VeeContactName(2) IsNot Nothing Then
                                ' Only indexes 0 to 2 of VeeContactName are read, so any longer
                                ' array has its extra entries ignored.
                                .VeeContactName_3 = CType(VBStrToHPStr(Me.VeeContactName(2).PadRight(30), 30), Char())
                            Else
                                ' After the three names the text widths total 42 + 90 = 132.
                                .VeeContactName_3 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactTitle_1
                            If Me.VeeContactTitle(0) IsNot Nothing Then
                                .VeeContactTitle_1 = CType(VBStrToHPStr(Me.VeeContactTitle(0).PadRight(30), 30), Char())
                            Else
                                .VeeContactTitle_1 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactTitle_2
                            If Me.VeeContactTitle(1) IsNot Nothing Then
                                .VeeContactTitle_2 = CType(VBStrToHPStr(Me.VeeContactTitle(1).PadRight(30), 30), Char())
                            Else
                                .VeeContactTitle_2 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactTitle_3
                            If Me.VeeContactTitle(2) IsNot Nothing Then
                                .VeeContactTitle_3 = CType(VBStrToHPStr(Me.VeeContactTitle(2).PadRight(30), 30), Char())
                            Else
                                ' After the third title the text widths total 132 + 90 = 222.
                                .VeeContactTitle_3 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactDept_1
                            If Me.VeeContactDept(0) IsNot Nothing Then
                                .VeeContactDept_1 = CType(VBStrToHPStr(Me.VeeContactDept(0).PadRight(30), 30), Char())
                            Else
                                .VeeContactDept_1 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactDept_2
                            If Me.VeeContactDept(1) IsNot Nothing Then
                                .VeeContactDept_2 = CType(VBStrToHPStr(Me.VeeContactDept(1).PadRight(30), 30), Char())
                            Else
                                .VeeContactDept_2 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactDept_3
                            If Me.VeeContactDept(2) IsNot Nothing Then
                                .VeeContactDept_3 = CType(VBStrToHPStr(Me.VeeContactDept(2).PadRight(30), 30), Char())
                            Else
                                ' After the third department the text widths total 222 + 90 = 312.
                                .VeeContactDept_3 = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' VeeContactPhone_1
                            If Me.VeeContactPhone(0) IsNot Nothing Then
                                .VeeContactPhone_1 = CType(VBStrToHPStr(Me.VeeContactPhone(0).PadRight(24), 24), Char())
                            Else
                                ' The phone group follows 312 characters of earlier text, and a
                                ' Nothing first phone gives 24 blanks.
                                .VeeContactPhone_1 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_2
                            If Me.VeeContactPhone(1) IsNot Nothing Then
                                .VeeContactPhone_2 = CType(VBStrToHPStr(Me.VeeContactPhone(1).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_2 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_3
                            If Me.VeeContactPhone(2) IsNot Nothing Then
                                .VeeContactPhone_3 = CType(VBStrToHPStr(Me.VeeContactPhone(2).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_3 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_4
                            If Me.VeeContactPhone(3) IsNot Nothing Then
                                .VeeContactPhone_4 = CType(VBStrToHPStr(Me.VeeContactPhone(3).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_4 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_5
                            If Me.VeeContactPhone(4) IsNot Nothing Then
                                .VeeContactPhone_5 = CType(VBStrToHPStr(Me.VeeContactPhone(4).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_5 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_6
                            If Me.VeeContactPhone(5) IsNot Nothing Then
                                .VeeContactPhone_6 = CType(VBStrToHPStr(Me.VeeContactPhone(5).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_6 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_7
                            If Me.VeeContactPhone(6) IsNot Nothing Then
                                .VeeContactPhone_7 = CType(VBStrToHPStr(Me.VeeContactPhone(6).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_7 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_8
                            If Me.VeeContactPhone(7) IsNot Nothing Then
                                .VeeContactPhone_8 = CType(VBStrToHPStr(Me.VeeContactPhone(7).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_8 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_9
                            If Me.VeeContactPhone(8) IsNot Nothing Then
                                .VeeContactPhone_9 = CType(VBStrToHPStr(Me.VeeContactPhone(8).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_9 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_10
                            If Me.VeeContactPhone(9) IsNot Nothing Then
                                .VeeContactPhone_10 = CType(VBStrToHPStr(Me.VeeContactPhone(9).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_10 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_11
                            If Me.VeeContactPhone(10) IsNot Nothing Then
                                .VeeContactPhone_11 = CType(VBStrToHPStr(Me.VeeContactPhone(10).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_11 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_12
                            If Me.VeeContactPhone(11) IsNot Nothing Then
                                .VeeContactPhone_12 = CType(VBStrToHPStr(Me.VeeContactPhone(11).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_12 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_13
                            If Me.VeeContactPhone(12) IsNot Nothing Then
                                .VeeContactPhone_13 = CType(VBStrToHPStr(Me.VeeContactPhone(12).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_13 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_14
                            If Me.VeeContactPhone(13) IsNot Nothing Then
                                .VeeContactPhone_14 = CType(VBStrToHPStr(Me.VeeContactPhone(13).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_14 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_15
                            If Me.VeeContactPhone(14) IsNot Nothing Then
                                .VeeContactPhone_15 = CType(VBStrToHPStr(Me.VeeContactPhone(14).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_15 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_16
                            If Me.VeeContactPhone(15) IsNot Nothing Then
                                .VeeContactPhone_16 = CType(VBStrToHPStr(Me.VeeContactPhone(15).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_16 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_17
                            If Me.VeeContactPhone(16) IsNot Nothing Then
                                .VeeContactPhone_17 = CType(VBStrToHPStr(Me.VeeContactPhone(16).PadRight(24), 24), Char())
                            Else
                                .VeeContactPhone_17 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactPhone_18
                            If Me.VeeContactPhone(17) IsNot Nothing Then
                                .VeeContactPhone_18 = CType(VBStrToHPStr(Me.VeeContactPhone(17).PadRight(24), 24), Char())
                            Else
                                ' After eighteen phones the text widths total 312 + 432 = 744.
                                .VeeContactPhone_18 = CType(VBStrToHPStr(Space(24), 24), Char())
                            End If
                            ' VeeContactEmail_1
                            If Me.VeeContactEmail(0) IsNot Nothing Then
                                .VeeContactEmail_1 = CType(VBStrToHPStr(Me.VeeContactEmail(0).PadRight(50), 50), Char())
                            Else
                                .VeeContactEmail_1 = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' VeeContactEmail_2
                            If Me.VeeContactEmail(1) IsNot Nothing Then
                                .VeeContactEmail_2 = CType(VBStrToHPStr(Me.VeeContactEmail(1).PadRight(50), 50), Char())
                            Else
                                .VeeContactEmail_2 = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' VeeContactEmail_3
                            If Me.VeeContactEmail(2) IsNot Nothing Then
                                .VeeContactEmail_3 = CType(VBStrToHPStr(Me.VeeContactEmail(2).PadRight(50), 50), Char())
                            Else
                                ' After three e-mail addresses the text widths total 744 + 150 =
                                ' 894.
                                .VeeContactEmail_3 = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' VeeContactWebPage_1
                            If Me.VeeContactWebPage(0) IsNot Nothing Then
                                .VeeContactWebPage_1 = CType(VBStrToHPStr(Me.VeeContactWebPage(0).PadRight(50), 50), Char())
                            Else
                                .VeeContactWebPage_1 = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' VeeContactWebPage_2
                            If Me.VeeContactWebPage(1) IsNot Nothing Then
                                .VeeContactWebPage_2 = CType(VBStrToHPStr(Me.VeeContactWebPage(1).PadRight(50), 50), Char())
                            Else
                                .VeeContactWebPage_2 = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' VeeContactWebPage_3
                            If Me.VeeContactWebPage(2) IsNot Nothing Then
                                .VeeContactWebPage_3 = CType(VBStrToHPStr(Me.VeeContactWebPage(2).PadRight(50), 50), Char())
                            Else
                                ' After three web pages the text widths total 894 + 150 = 1044.
                                .VeeContactWebPage_3 = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' VeeContactRfuFlag_1
                            If Me.VeeContactRfuFlag(0) IsNot Nothing Then
                                .VeeContactRfuFlag_1 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(0).PadRight(1), 1), Char())
                            Else
                                ' A Nothing or empty flag gives one blank, so the two cases
                                ' produce the same character here too.
                                .VeeContactRfuFlag_1 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_2
                            If Me.VeeContactRfuFlag(1) IsNot Nothing Then
                                .VeeContactRfuFlag_2 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(1).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_2 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_3
                            If Me.VeeContactRfuFlag(2) IsNot Nothing Then
                                .VeeContactRfuFlag_3 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(2).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_3 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_4
                            If Me.VeeContactRfuFlag(3) IsNot Nothing Then
                                .VeeContactRfuFlag_4 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(3).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_4 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_5
                            If Me.VeeContactRfuFlag(4) IsNot Nothing Then
                                .VeeContactRfuFlag_5 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(4).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_5 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_6
                            If Me.VeeContactRfuFlag(5) IsNot Nothing Then
                                .VeeContactRfuFlag_6 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(5).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_6 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_7
                            If Me.VeeContactRfuFlag(6) IsNot Nothing Then
                                .VeeContactRfuFlag_7 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(6).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_7 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_8
                            If Me.VeeContactRfuFlag(7) IsNot Nothing Then
                                .VeeContactRfuFlag_8 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(7).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_8 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_9
                            If Me.VeeContactRfuFlag(8) IsNot Nothing Then
                                .VeeContactRfuFlag_9 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(8).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_9 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_10
                            If Me.VeeContactRfuFlag(9) IsNot Nothing Then
                                .VeeContactRfuFlag_10 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(9).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_10 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_11
                            If Me.VeeContactRfuFlag(10) IsNot Nothing Then
                                .VeeContactRfuFlag_11 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(10).PadRight(1), 1), Char())
                            Else
                                .VeeContactRfuFlag_11 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeContactRfuFlag_12
                            If Me.VeeContactRfuFlag(11) IsNot Nothing Then
                                .VeeContactRfuFlag_12 = CType(VBStrToHPStr(Me.VeeContactRfuFlag(11).PadRight(1), 1), Char())
                            Else
                                ' After twelve flags the text widths total 1044 + 12 = 1056.
                                .VeeContactRfuFlag_12 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' VeeRfu
                            If Me.VeeRfu IsNot Nothing Then
                                .VeeRfu = CType(VBStrToHPStr(Me.VeeRfu.PadRight(50), 50), Char())
                            Else
                                ' After VeeRfu the text widths total 1056 + 50 = 1106.
                                .VeeRfu = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' VeeAuditDate
                            .VeeAuditDate = CType(VBDateToCOMP(Me.VeeAuditDate), Char())
                            ' VeeAuditId
                            If Me.VeeAuditId IsNot Nothing Then
                                ' The field is 4 wide here, against 8 in the QDBI layout. PadRight
                                ' does not shorten, so an id longer than 4 is passed to
                                ' VBStrToHPStr at its full length.
                                .VeeAuditId = CType(VBStrToHPStr(Me.VeeAuditId.PadRight(4), 4), Char())
                            Else
                                ' A Nothing id gives four blanks. The text widths reach 1110,
                                ' three fewer than after the 8-wide QDBI id.
                                .VeeAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAuditTime
                            .VeeAuditTime = CType(VarToCOMP(Me.VeeAuditTime, 8, 0), Char())
                            ' VeeAddtlCategory_1
                            If Me.VeeAddtlCategory(0) IsNot Nothing Then
                                ' Categories keep the same width and order as in the QDBI layout,
                                ' 4 characters from indexes 0 to 8.
                                .VeeAddtlCategory_1 = CType(VBStrToHPStr(Me.VeeAddtlCategory(0).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_1 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_2
                            If Me.VeeAddtlCategory(1) IsNot Nothing Then
                                .VeeAddtlCategory_2 = CType(VBStrToHPStr(Me.VeeAddtlCategory(1).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_2 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_3
                            If Me.VeeAddtlCategory(2) IsNot Nothing Then
                                .VeeAddtlCategory_3 = CType(VBStrToHPStr(Me.VeeAddtlCategory(2).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_3 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_4
                            If Me.VeeAddtlCategory(3) IsNot Nothing Then
                                .VeeAddtlCategory_4 = CType(VBStrToHPStr(Me.VeeAddtlCategory(3).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_4 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_5
                            If Me.VeeAddtlCategory(4) IsNot Nothing Then
                                .VeeAddtlCategory_5 = CType(VBStrToHPStr(Me.VeeAddtlCategory(4).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_5 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_6
                            If Me.VeeAddtlCategory(5) IsNot Nothing Then
                                .VeeAddtlCategory_6 = CType(VBStrToHPStr(Me.VeeAddtlCategory(5).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_6 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_7
                            If Me.VeeAddtlCategory(6) IsNot Nothing Then
                                .VeeAddtlCategory_7 = CType(VBStrToHPStr(Me.VeeAddtlCategory(6).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_7 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_8
                            If Me.VeeAddtlCategory(7) IsNot Nothing Then
                                .VeeAddtlCategory_8 = CType(VBStrToHPStr(Me.VeeAddtlCategory(7).PadRight(4), 4), Char())
                            Else
                                .VeeAddtlCategory_8 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VeeAddtlCategory_9
                            If Me.VeeAddtlCategory(8) IsNot Nothing Then
                                .VeeAddtlCategory_9 = CType(VBStrToHPStr(Me.VeeAddtlCategory(8).PadRight(4), 4), Char())
                            Else
                                ' Nine categories of 4 add 36 to the earlier 1110.
                                .VeeAddtlCategory_9 = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If

                            ' Every field written above is overwritten on each call before the
                            ' buffer is rendered. The text widths passed in this layout total 1146
                            ' characters, not counting the encoded audit date and time.
                            Return Me.sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' The handling is the same as in the QDBI branch: a blocking message box,
                        ' then an ApplicationException carrying the original message and stack
                        ' trace only as text.
                        Call MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The throw leaves sHPInt as it stood at the failing step. Fields assigned
                        ' earlier in this call hold this record's values, and the rest hold
                        ' whatever an earlier call left.
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

        End Function

#End Region


    End Structure

End Class
