' Turns the values held in a BENEFIT_CTL into a fixed-width record string, in one of two layouts
' chosen by the format name passed to AsString. A name of "QDBI" selects the sQDBIInt image; upper
' or lower case and surrounding spaces are ignored. Any other name falls through to the sHPInt
' image, which writes no DiSig1 values and encodes the audit date and time with the COMP helpers
' instead of the unsigned-number helpers. In both branches each text field is right-padded with
' spaces to its width, a Nothing text becomes all spaces, and each numeric array element is
' encoded on its own. The filled image's own AsString then produces the result. Both images are
' kept on the structure and overwritten field by field on each call, and any failure shows a
' message box and is then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Public Structure BENEFIT_CTL
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds the record in two steps: it first assigns the fields of one layout image from
        ''' this structure's members, then returns that image's AsString. Both branches write the
        ''' fields in the same sequence: Key, the DiSig values, the Bcname slots, Filler, AuditId,
        ''' AuditDate and AuditTime, with the DiSig1 values appended only in the QDBI branch. Arrays
        ''' are read at fixed indexes, so DiSig and DiSig1 need at least 100 elements and Bcname at
        ''' least 12. A shorter array, or one that is Nothing, raises an exception inside the Try,
        ''' and that exception comes back to the caller as an ApplicationException.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString

            ' The name is upper-cased and trimmed before the match. For example, " qdbi " becomes
            ' "QDBI" and selects the QDBI layout, while "HP", "QDB" or an empty string all reach
            ' Case Else. A misspelled format name therefore produces the HP layout rather than an
            ' error.
            Select Case Trim(UCase(DataFormatString))

                ' Beyond the fields shared with the other branch, the QDBI layout encodes
                ' AuditDate and AuditTime with VBDateToHPUnsignedNum and VarToHPUnsignedNum. After
                ' the audit fields it also writes all 100 DiSig1 values, which the other branch
                ' does not.
                Case "QDBI"

                    'create the QDBI structure
                    Try

                        ' The With block writes directly into the sQDBIInt image held by this
                        ' structure. Every field assigned below is replaced on each call, so a
                        ' value set for one record does not carry over into the string built for
                        ' the next.
                        With sQDBIInt

                            'Key (2 bytes)
                            If Key IsNot Nothing Then
                                ' PadRight(2) brings a short key up to the field width before
                                ' conversion. For example, a key of "A" becomes "A" followed by
                                ' one space, and that string is passed with width 2. PadRight
                                ' never shortens a string, so a key longer than two characters
                                ' reaches VBStrToHPStr at its full length.
                                .Key = VBStrToHPStr(Key.PadRight(2), 2)
                            Else
                                ' Calling PadRight on a Nothing key would throw, so a missing key
                                ' is replaced by Space(2). The key field is then blank but still
                                ' the same width as a padded key.
                                .Key = VBStrToHPStr(Space(2), 2)
                            End If

                            'DiSig (100 bytes)
                            .DiSig_1 = VarToHPUnsignedNum(DiSig(0), 1, 0)
                            ' Each DiSig element goes through the same encoder with the arguments
                            ' 1 and 0. Array index i fills field DiSig_(i+1): DiSig(0) goes to
                            ' DiSig_1, DiSig(1) to DiSig_2, and DiSig(99) to DiSig_100. If
                            ' elements are added or reordered, the index must stay one below the
                            ' field suffix.
                            .DiSig_2 = VarToHPUnsignedNum(DiSig(1), 1, 0)
                            .DiSig_3 = VarToHPUnsignedNum(DiSig(2), 1, 0)
                            .DiSig_4 = VarToHPUnsignedNum(DiSig(3), 1, 0)
                            .DiSig_5 = VarToHPUnsignedNum(DiSig(4), 1, 0)
                            .DiSig_6 = VarToHPUnsignedNum(DiSig(5), 1, 0)
                            .DiSig_7 = VarToHPUnsignedNum(DiSig(6), 1, 0)
                            .DiSig_8 = VarToHPUnsignedNum(DiSig(7), 1, 0)
                            .DiSig_9 = VarToHPUnsignedNum(DiSig(8), 1, 0)
                            .DiSig_10 = VarToHPUnsignedNum(DiSig(9), 1, 0)
                            .DiSig_11 = VarToHPUnsignedNum(DiSig(10), 1, 0)
                            .DiSig_12 = VarToHPUnsignedNum(DiSig(11), 1, 0)
                            .DiSig_13 = VarToHPUnsignedNum(DiSig(12), 1, 0)
                            .DiSig_14 = VarToHPUnsignedNum(DiSig(13), 1, 0)
                            .DiSig_15 = VarToHPUnsignedNum(DiSig(14), 1, 0)
                            .DiSig_16 = VarToHPUnsignedNum(DiSig(15), 1, 0)
                            .DiSig_17 = VarToHPUnsignedNum(DiSig(16), 1, 0)
                            .DiSig_18 = VarToHPUnsignedNum(DiSig(17), 1, 0)
                            .DiSig_19 = VarToHPUnsignedNum(DiSig(18), 1, 0)
                            .DiSig_20 = VarToHPUnsignedNum(DiSig(19), 1, 0)
                            .DiSig_21 = VarToHPUnsignedNum(DiSig(20), 1, 0)
                            .DiSig_22 = VarToHPUnsignedNum(DiSig(21), 1, 0)
                            .DiSig_23 = VarToHPUnsignedNum(DiSig(22), 1, 0)
                            .DiSig_24 = VarToHPUnsignedNum(DiSig(23), 1, 0)
                            .DiSig_25 = VarToHPUnsignedNum(DiSig(24), 1, 0)
                            .DiSig_26 = VarToHPUnsignedNum(DiSig(25), 1, 0)
                            .DiSig_27 = VarToHPUnsignedNum(DiSig(26), 1, 0)
                            .DiSig_28 = VarToHPUnsignedNum(DiSig(27), 1, 0)
                            .DiSig_29 = VarToHPUnsignedNum(DiSig(28), 1, 0)
                            .DiSig_30 = VarToHPUnsignedNum(DiSig(29), 1, 0)
                            .DiSig_31 = VarToHPUnsignedNum(DiSig(30), 1, 0)
                            .DiSig_32 = VarToHPUnsignedNum(DiSig(31), 1, 0)
                            .DiSig_33 = VarToHPUnsignedNum(DiSig(32), 1, 0)
                            .DiSig_34 = VarToHPUnsignedNum(DiSig(33), 1, 0)
                            ' The mapping continues in the same pattern here, for example
                            ' DiSig(34) to DiSig_35. Each element is converted on its own, so a
                            ' value the encoder rejects anywhere in the array stops the whole
                            ' record at that element.
                            .DiSig_35 = VarToHPUnsignedNum(DiSig(34), 1, 0)
                            .DiSig_36 = VarToHPUnsignedNum(DiSig(35), 1, 0)
                            .DiSig_37 = VarToHPUnsignedNum(DiSig(36), 1, 0)
                            .DiSig_38 = VarToHPUnsignedNum(DiSig(37), 1, 0)
                            .DiSig_39 = VarToHPUnsignedNum(DiSig(38), 1, 0)
                            .DiSig_40 = VarToHPUnsignedNum(DiSig(39), 1, 0)
                            .DiSig_41 = VarToHPUnsignedNum(DiSig(40), 1, 0)
                            .DiSig_42 = VarToHPUnsignedNum(DiSig(41), 1, 0)
                            .DiSig_43 = VarToHPUnsignedNum(DiSig(42), 1, 0)
                            .DiSig_44 = VarToHPUnsignedNum(DiSig(43), 1, 0)
                            .DiSig_45 = VarToHPUnsignedNum(DiSig(44), 1, 0)
                            .DiSig_46 = VarToHPUnsignedNum(DiSig(45), 1, 0)
                            .DiSig_47 = VarToHPUnsignedNum(DiSig(46), 1, 0)
                            .DiSig_48 = VarToHPUnsignedNum(DiSig(47), 1, 0)
                            .DiSig_49 = VarToHPUnsignedNum(DiSig(48), 1, 0)
                            .DiSig_50 = VarToHPUnsignedNum(DiSig(49), 1, 0)
                            .DiSig_51 = VarToHPUnsignedNum(DiSig(50), 1, 0)
                            .DiSig_52 = VarToHPUnsignedNum(DiSig(51), 1, 0)
                            .DiSig_53 = VarToHPUnsignedNum(DiSig(52), 1, 0)
                            .DiSig_54 = VarToHPUnsignedNum(DiSig(53), 1, 0)
                            .DiSig_55 = VarToHPUnsignedNum(DiSig(54), 1, 0)
                            .DiSig_56 = VarToHPUnsignedNum(DiSig(55), 1, 0)
                            .DiSig_57 = VarToHPUnsignedNum(DiSig(56), 1, 0)
                            .DiSig_58 = VarToHPUnsignedNum(DiSig(57), 1, 0)
                            .DiSig_59 = VarToHPUnsignedNum(DiSig(58), 1, 0)
                            .DiSig_60 = VarToHPUnsignedNum(DiSig(59), 1, 0)
                            .DiSig_61 = VarToHPUnsignedNum(DiSig(60), 1, 0)
                            .DiSig_62 = VarToHPUnsignedNum(DiSig(61), 1, 0)
                            .DiSig_63 = VarToHPUnsignedNum(DiSig(62), 1, 0)
                            .DiSig_64 = VarToHPUnsignedNum(DiSig(63), 1, 0)
                            .DiSig_65 = VarToHPUnsignedNum(DiSig(64), 1, 0)
                            .DiSig_66 = VarToHPUnsignedNum(DiSig(65), 1, 0)
                            .DiSig_67 = VarToHPUnsignedNum(DiSig(66), 1, 0)
                            .DiSig_68 = VarToHPUnsignedNum(DiSig(67), 1, 0)
                            .DiSig_69 = VarToHPUnsignedNum(DiSig(68), 1, 0)
                            .DiSig_70 = VarToHPUnsignedNum(DiSig(69), 1, 0)
                            .DiSig_71 = VarToHPUnsignedNum(DiSig(70), 1, 0)
                            .DiSig_72 = VarToHPUnsignedNum(DiSig(71), 1, 0)
                            .DiSig_73 = VarToHPUnsignedNum(DiSig(72), 1, 0)
                            .DiSig_74 = VarToHPUnsignedNum(DiSig(73), 1, 0)
                            .DiSig_75 = VarToHPUnsignedNum(DiSig(74), 1, 0)
                            .DiSig_76 = VarToHPUnsignedNum(DiSig(75), 1, 0)
                            .DiSig_77 = VarToHPUnsignedNum(DiSig(76), 1, 0)
                            .DiSig_78 = VarToHPUnsignedNum(DiSig(77), 1, 0)
                            .DiSig_79 = VarToHPUnsignedNum(DiSig(78), 1, 0)
                            .DiSig_80 = VarToHPUnsignedNum(DiSig(79), 1, 0)
                            .DiSig_81 = VarToHPUnsignedNum(DiSig(80), 1, 0)
                            .DiSig_82 = VarToHPUnsignedNum(DiSig(81), 1, 0)
                            .DiSig_83 = VarToHPUnsignedNum(DiSig(82), 1, 0)
                            .DiSig_84 = VarToHPUnsignedNum(DiSig(83), 1, 0)
                            .DiSig_85 = VarToHPUnsignedNum(DiSig(84), 1, 0)
                            .DiSig_86 = VarToHPUnsignedNum(DiSig(85), 1, 0)
                            .DiSig_87 = VarToHPUnsignedNum(DiSig(86), 1, 0)
                            .DiSig_88 = VarToHPUnsignedNum(DiSig(87), 1, 0)
                            .DiSig_89 = VarToHPUnsignedNum(DiSig(88), 1, 0)
                            .DiSig_90 = VarToHPUnsignedNum(DiSig(89), 1, 0)
                            .DiSig_91 = VarToHPUnsignedNum(DiSig(90), 1, 0)
                            .DiSig_92 = VarToHPUnsignedNum(DiSig(91), 1, 0)
                            .DiSig_93 = VarToHPUnsignedNum(DiSig(92), 1, 0)
                            .DiSig_94 = VarToHPUnsignedNum(DiSig(93), 1, 0)
                            .DiSig_95 = VarToHPUnsignedNum(DiSig(94), 1, 0)
                            .DiSig_96 = VarToHPUnsignedNum(DiSig(95), 1, 0)
                            .DiSig_97 = VarToHPUnsignedNum(DiSig(96), 1, 0)
                            .DiSig_98 = VarToHPUnsignedNum(DiSig(97), 1, 0)
                            .DiSig_99 = VarToHPUnsignedNum(DiSig(98), 1, 0)
                            ' DiSig(99) is the last element read. An array with fewer than 100
                            ' elements fails at or before this line, and the Catch below turns
                            ' that index error into an ApplicationException.
                            .DiSig_100 = VarToHPUnsignedNum(DiSig(99), 1, 0)

                            'Bcname (96 bytes)	Array of 12 elements with 8 bytes.
                            If Bcname(0) IsNot Nothing Then
                                ' Each Bcname slot is padded to eight characters before
                                ' conversion. For example, "BEN" becomes "BEN" followed by five
                                ' spaces. Slot i fills field Bcname_(i+1), so Bcname(0) goes to
                                ' Bcname_1.
                                .Bcname_1 = VBStrToHPStr(Bcname(0).PadRight(8), 8)
                            Else
                                ' A Nothing slot is written as eight spaces. An unset name
                                ' therefore still fills its full eight-character slot, and the
                                ' slots after it keep their places in the image.
                                .Bcname_1 = VBStrToHPStr(Space(8), 8)
                            End If
                            ' The remaining slots repeat the same test-and-pad pattern. Each
                            ' element is checked separately, so an array can mix set and unset
                            ' names.
                            If Bcname(1) IsNot Nothing Then
                                .Bcname_2 = VBStrToHPStr(Bcname(1).PadRight(8), 8)
                            Else
                                .Bcname_2 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(2) IsNot Nothing Then
                                .Bcname_3 = VBStrToHPStr(Bcname(2).PadRight(8), 8)
                            Else
                                .Bcname_3 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(3) IsNot Nothing Then
                                .Bcname_4 = VBStrToHPStr(Bcname(3).PadRight(8), 8)
                            Else
                                .Bcname_4 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(4) IsNot Nothing Then
                                .Bcname_5 = VBStrToHPStr(Bcname(4).PadRight(8), 8)
                            Else
                                .Bcname_5 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(5) IsNot Nothing Then
                                .Bcname_6 = VBStrToHPStr(Bcname(5).PadRight(8), 8)
                            Else
                                .Bcname_6 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(6) IsNot Nothing Then
                                .Bcname_7 = VBStrToHPStr(Bcname(6).PadRight(8), 8)
                            Else
                                .Bcname_7 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(7) IsNot Nothing Then
                                .Bcname_8 = VBStrToHPStr(Bcname(7).PadRight(8), 8)
                            Else
                                .Bcname_8 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(8) IsNot Nothing Then
                                .Bcname_9 = VBStrToHPStr(Bcname(8).PadRight(8), 8)
                            Else
                                .Bcname_9 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(9) IsNot Nothing Then
                                .Bcname_10 = VBStrToHPStr(Bcname(9).PadRight(8), 8)
                            Else
                                .Bcname_10 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(10) IsNot Nothing Then
                                .Bcname_11 = VBStrToHPStr(Bcname(10).PadRight(8), 8)
                            Else
                                .Bcname_11 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(11) IsNot Nothing Then
                                ' Bcname(11) is the twelfth and last slot read. Twelve slots of
                                ' eight characters each make up the 96 characters noted for this
                                ' block.
                                .Bcname_12 = VBStrToHPStr(Bcname(11).PadRight(8), 8)
                            Else
                                .Bcname_12 = VBStrToHPStr(Space(8), 8)
                            End If

                            'Filler  (4 bytes)
                            If Filler IsNot Nothing Then
                                ' Filler is padded to four characters before conversion. For
                                ' example, "X" becomes "X" followed by three spaces.
                                .Filler = VBStrToHPStr(Filler.PadRight(4), 4)
                            Else
                                ' A Nothing Filler becomes four spaces, which keeps AuditId and
                                ' the fields after it at their positions.
                                .Filler = VBStrToHPStr(Space(4), 4)
                            End If

                            'AuditId     (8 bytes)
                            If AuditId IsNot Nothing Then
                                ' In this branch AuditId is padded to eight characters and passed
                                ' with width 8. For example, "USR1" becomes "USR1" followed by
                                ' four spaces.
                                .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                ' A Nothing AuditId is written as eight spaces, the same width as
                                ' a padded identifier.
                                .AuditId = VBStrToHPStr(Space(8), 8)
                            End If

                            'AuditDate    caUnsigned (4 bytes) 
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate)

                            'AuditTime           (4 bytes) 
                            .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)

                            'DiSig1 (100 bytes)
                            .DiSig1_1 = VarToHPUnsignedNum(DiSig1(0), 1, 0)
                            ' The DiSig1 values follow the audit fields in this image and use the
                            ' same encoder arguments, 1 and 0, as DiSig. Index i again fills field
                            ' DiSig1_(i+1), so DiSig1(0) goes to DiSig1_1.
                            .DiSig1_2 = VarToHPUnsignedNum(DiSig1(1), 1, 0)
                            .DiSig1_3 = VarToHPUnsignedNum(DiSig1(2), 1, 0)
                            .DiSig1_4 = VarToHPUnsignedNum(DiSig1(3), 1, 0)
                            .DiSig1_5 = VarToHPUnsignedNum(DiSig1(4), 1, 0)
                            .DiSig1_6 = VarToHPUnsignedNum(DiSig1(5), 1, 0)
                            .DiSig1_7 = VarToHPUnsignedNum(DiSig1(6), 1, 0)
                            .DiSig1_8 = VarToHPUnsignedNum(DiSig1(7), 1, 0)
                            .DiSig1_9 = VarToHPUnsignedNum(DiSig1(8), 1, 0)
                            .DiSig1_10 = VarToHPUnsignedNum(DiSig1(9), 1, 0)
                            .DiSig1_11 = VarToHPUnsignedNum(DiSig1(10), 1, 0)
                            .DiSig1_12 = VarToHPUnsignedNum(DiSig1(11), 1, 0)
                            .DiSig1_13 = VarToHPUnsignedNum(DiSig1(12), 1, 0)
                            .DiSig1_14 = VarToHPUnsignedNum(DiSig1(13), 1, 0)
                            .DiSig1_15 = VarToHPUnsignedNum(DiSig1(14), 1, 0)
                            .DiSig1_16 = VarToHPUnsignedNum(DiSig1(15), 1, 0)
                            .DiSig1_17 = VarToHPUnsignedNum(DiSig1(16), 1, 0)
                            .DiSig1_18 = VarToHPUnsignedNum(DiSig1(17), 1, 0)
                            .DiSig1_19 = VarToHPUnsignedNum(DiSig1(18), 1, 0)
                            .DiSig1_20 = VarToHPUnsignedNum(DiSig1(19), 1, 0)
                            .DiSig1_21 = VarToHPUnsignedNum(DiSig1(20), 1, 0)
                            .DiSig1_22 = VarToHPUnsignedNum(DiSig1(21), 1, 0)
                            .DiSig1_23 = VarToHPUnsignedNum(DiSig1(22), 1, 0)
                            .DiSig1_24 = VarToHPUnsignedNum(DiSig1(23), 1, 0)
                            .DiSig1_25 = VarToHPUnsignedNum(DiSig1(24), 1, 0)
                            .DiSig1_26 = VarToHPUnsignedNum(DiSig1(25), 1, 0)
                            .DiSig1_27 = VarToHPUnsignedNum(DiSig1(26), 1, 0)
                            .DiSig1_28 = VarToHPUnsignedNum(DiSig1(27), 1, 0)
                            .DiSig1_29 = VarToHPUnsignedNum(DiSig1(28), 1, 0)
                            .DiSig1_30 = VarToHPUnsignedNum(DiSig1(29), 1, 0)
                            .DiSig1_31 = VarToHPUnsignedNum(DiSig1(30), 1, 0)
                            .DiSig1_32 = VarToHPUnsignedNum(DiSig1(31), 1, 0)
                            .DiSig1_33 = VarToHPUnsignedNum(DiSig1(32), 1, 0)
                            ' Here DiSig1(33) fills DiSig1_34, keeping the same one-off offset
                            ' between array index and field suffix.
                            .DiSig1_34 = VarToHPUnsignedNum(DiSig1(33), 1, 0)
                            .DiSig1_35 = VarToHPUnsignedNum(DiSig1(34), 1, 0)
                            .DiSig1_36 = VarToHPUnsignedNum(DiSig1(35), 1, 0)
                            .DiSig1_37 = VarToHPUnsignedNum(DiSig1(36), 1, 0)
                            .DiSig1_38 = VarToHPUnsignedNum(DiSig1(37), 1, 0)
                            .DiSig1_39 = VarToHPUnsignedNum(DiSig1(38), 1, 0)
                            .DiSig1_40 = VarToHPUnsignedNum(DiSig1(39), 1, 0)
                            .DiSig1_41 = VarToHPUnsignedNum(DiSig1(40), 1, 0)
                            .DiSig1_42 = VarToHPUnsignedNum(DiSig1(41), 1, 0)
                            .DiSig1_43 = VarToHPUnsignedNum(DiSig1(42), 1, 0)
                            .DiSig1_44 = VarToHPUnsignedNum(DiSig1(43), 1, 0)
                            .DiSig1_45 = VarToHPUnsignedNum(DiSig1(44), 1, 0)
                            .DiSig1_46 = VarToHPUnsignedNum(DiSig1(45), 1, 0)
                            .DiSig1_47 = VarToHPUnsignedNum(DiSig1(46), 1, 0)
                            .DiSig1_48 = VarToHPUnsignedNum(DiSig1(47), 1, 0)
                            .DiSig1_49 = VarToHPUnsignedNum(DiSig1(48), 1, 0)
                            .DiSig1_50 = VarToHPUnsignedNum(DiSig1(49), 1, 0)
                            .DiSig1_51 = VarToHPUnsignedNum(DiSig1(50), 1, 0)
                            .DiSig1_52 = VarToHPUnsignedNum(DiSig1(51), 1, 0)
                            .DiSig1_53 = VarToHPUnsignedNum(DiSig1(52), 1, 0)
                            .DiSig1_54 = VarToHPUnsignedNum(DiSig1(53), 1, 0)
                            .DiSig1_55 = VarToHPUnsignedNum(DiSig1(54), 1, 0)
                            .DiSig1_56 = VarToHPUnsignedNum(DiSig1(55), 1, 0)
                            .DiSig1_57 = VarToHPUnsignedNum(DiSig1(56), 1, 0)
                            .DiSig1_58 = VarToHPUnsignedNum(DiSig1(57), 1, 0)
                            .DiSig1_59 = VarToHPUnsignedNum(DiSig1(58), 1, 0)
                            .DiSig1_60 = VarToHPUnsignedNum(DiSig1(59), 1, 0)
                            .DiSig1_61 = VarToHPUnsignedNum(DiSig1(60), 1, 0)
                            .DiSig1_62 = VarToHPUnsignedNum(DiSig1(61), 1, 0)
                            .DiSig1_63 = VarToHPUnsignedNum(DiSig1(62), 1, 0)
                            .DiSig1_64 = VarToHPUnsignedNum(DiSig1(63), 1, 0)
                            .DiSig1_65 = VarToHPUnsignedNum(DiSig1(64), 1, 0)
                            .DiSig1_66 = VarToHPUnsignedNum(DiSig1(65), 1, 0)
                            .DiSig1_67 = VarToHPUnsignedNum(DiSig1(66), 1, 0)
                            .DiSig1_68 = VarToHPUnsignedNum(DiSig1(67), 1, 0)
                            .DiSig1_69 = VarToHPUnsignedNum(DiSig1(68), 1, 0)
                            .DiSig1_70 = VarToHPUnsignedNum(DiSig1(69), 1, 0)
                            .DiSig1_71 = VarToHPUnsignedNum(DiSig1(70), 1, 0)
                            .DiSig1_72 = VarToHPUnsignedNum(DiSig1(71), 1, 0)
                            .DiSig1_73 = VarToHPUnsignedNum(DiSig1(72), 1, 0)
                            .DiSig1_74 = VarToHPUnsignedNum(DiSig1(73), 1, 0)
                            .DiSig1_75 = VarToHPUnsignedNum(DiSig1(74), 1, 0)
                            .DiSig1_76 = VarToHPUnsignedNum(DiSig1(75), 1, 0)
                            .DiSig1_77 = VarToHPUnsignedNum(DiSig1(76), 1, 0)
                            .DiSig1_78 = VarToHPUnsignedNum(DiSig1(77), 1, 0)
                            .DiSig1_79 = VarToHPUnsignedNum(DiSig1(78), 1, 0)
                            .DiSig1_80 = VarToHPUnsignedNum(DiSig1(79), 1, 0)
                            .DiSig1_81 = VarToHPUnsignedNum(DiSig1(80), 1, 0)
                            .DiSig1_82 = VarToHPUnsignedNum(DiSig1(81), 1, 0)
                            .DiSig1_83 = VarToHPUnsignedNum(DiSig1(82), 1, 0)
                            .DiSig1_84 = VarToHPUnsignedNum(DiSig1(83), 1, 0)
                            .DiSig1_85 = VarToHPUnsignedNum(DiSig1(84), 1, 0)
                            .DiSig1_86 = VarToHPUnsignedNum(DiSig1(85), 1, 0)
                            .DiSig1_87 = VarToHPUnsignedNum(DiSig1(86), 1, 0)
                            .DiSig1_88 = VarToHPUnsignedNum(DiSig1(87), 1, 0)
                            .DiSig1_89 = VarToHPUnsignedNum(DiSig1(88), 1, 0)
                            .DiSig1_90 = VarToHPUnsignedNum(DiSig1(89), 1, 0)
                            .DiSig1_91 = VarToHPUnsignedNum(DiSig1(90), 1, 0)
                            .DiSig1_92 = VarToHPUnsignedNum(DiSig1(91), 1, 0)
                            .DiSig1_93 = VarToHPUnsignedNum(DiSig1(92), 1, 0)
                            .DiSig1_94 = VarToHPUnsignedNum(DiSig1(93), 1, 0)
                            .DiSig1_95 = VarToHPUnsignedNum(DiSig1(94), 1, 0)
                            .DiSig1_96 = VarToHPUnsignedNum(DiSig1(95), 1, 0)
                            .DiSig1_97 = VarToHPUnsignedNum(DiSig1(96), 1, 0)
                            .DiSig1_98 = VarToHPUnsignedNum(DiSig1(97), 1, 0)
                            .DiSig1_99 = VarToHPUnsignedNum(DiSig1(98), 1, 0)
                            ' DiSig1(99) is the last value read, so DiSig1 also needs at least 100
                            ' elements. Once this line runs, every field of the QDBI image used
                            ' here has been set, and the image's AsString can be called.
                            .DiSig1_100 = VarToHPUnsignedNum(DiSig1(99), 1, 0)

                        End With

                        'follow HPimage order of structure variables
                        AsString = sQDBIInt.AsString

                    Catch err As Exception

                        ' Any exception raised while building the image is shown in a modal
                        ' message box, with the class and structure names, the message and the
                        ' stack trace. MsgBox does not return until the box is closed, so the
                        ' rethrow below waits for the user. The ApplicationException that follows
                        ' carries the original message and stack trace only as text, with no inner
                        ' exception.
                        MsgBox("Error in public AsString.  " & _
                               "Class>PERPAY and structure>BENEFIT_CTL.  " & _
                               "message>" & err.Message.ToString & _
                               "<stacktrace>" & err.StackTrace.ToString)

                        'then throw new application exception
                        Throw New System.ApplicationException("Error in public AsString.  " & _
                                                              "Class>PERPAY and structure>BENEFIT_CTL.  " & _
                                                              "message>" & err.Message.ToString & _
                                                              "<stacktrace>" & err.StackTrace.ToString)
                    End Try

                ' Every format name other than QDBI arrives here, whatever its text. The fields
                ' are written in the same sequence as the QDBI branch up to AuditTime. AuditDate
                ' and AuditTime are encoded with VBDateToCOMP and VarToCOMP, and no DiSig1 values
                ' are written.
                Case Else 'assume HP native structure

                    'create the HP structure
                    Try

                        ' The With block writes directly into the sHPInt image held by this
                        ' structure. Each field assigned below is replaced on every call that
                        ' takes this branch.
                        With sHPInt

                            'Key (2 bytes)
                            If Key IsNot Nothing Then
                                ' The key is padded exactly as in the QDBI branch, so "A" becomes
                                ' "A" followed by one space, and a Nothing key becomes two spaces.
                                .Key = VBStrToHPStr(Key.PadRight(2), 2)
                            Else
                                .Key = VBStrToHPStr(Space(2), 2)
                            End If

                            'DiSig (100 bytes)
                            .DiSig_1 = VarToHPUnsignedNum(DiSig(0), 1, 0)
                            ' The DiSig values are encoded just as in the QDBI branch, with the
                            ' arguments 1 and 0 and index i filling DiSig_(i+1). Both layouts
                            ' therefore carry the same 100 values under the same field names.
                            .DiSig_2 = VarToHPUnsignedNum(DiSig(1), 1, 0)
                            .DiSig_3 = VarToHPUnsignedNum(DiSig(2), 1, 0)
                            .DiSig_4 = VarToHPUnsignedNum(DiSig(3), 1, 0)
                            .DiSig_5 = VarToHPUnsignedNum(DiSig(4), 1, 0)
                            .DiSig_6 = VarToHPUnsignedNum(DiSig(5), 1, 0)
                            .DiSig_7 = VarToHPUnsignedNum(DiSig(6), 1, 0)
                            .DiSig_8 = VarToHPUnsignedNum(DiSig(7), 1, 0)
                            .DiSig_9 = VarToHPUnsignedNum(DiSig(8), 1, 0)
                            .DiSig_10 = VarToHPUnsignedNum(DiSig(9), 1, 0)
                            .DiSig_11 = VarToHPUnsignedNum(DiSig(10), 1, 0)
                            .DiSig_12 = VarToHPUnsignedNum(DiSig(11), 1, 0)
                            .DiSig_13 = VarToHPUnsignedNum(DiSig(12), 1, 0)
                            .DiSig_14 = VarToHPUnsignedNum(DiSig(13), 1, 0)
                            .DiSig_15 = VarToHPUnsignedNum(DiSig(14), 1, 0)
                            .DiSig_16 = VarToHPUnsignedNum(DiSig(15), 1, 0)
                            .DiSig_17 = VarToHPUnsignedNum(DiSig(16), 1, 0)
                            .DiSig_18 = VarToHPUnsignedNum(DiSig(17), 1, 0)
                            .DiSig_19 = VarToHPUnsignedNum(DiSig(18), 1, 0)
                            .DiSig_20 = VarToHPUnsignedNum(DiSig(19), 1, 0)
                            .DiSig_21 = VarToHPUnsignedNum(DiSig(20), 1, 0)
                            .DiSig_22 = VarToHPUnsignedNum(DiSig(21), 1, 0)
                            .DiSig_23 = VarToHPUnsignedNum(DiSig(22), 1, 0)
                            .DiSig_24 = VarToHPUnsignedNum(DiSig(23), 1, 0)
                            .DiSig_25 = VarToHPUnsignedNum(DiSig(24), 1, 0)
                            .DiSig_26 = VarToHPUnsignedNum(DiSig(25), 1, 0)
                            .DiSig_27 = VarToHPUnsignedNum(DiSig(26), 1, 0)
                            .DiSig_28 = VarToHPUnsignedNum(DiSig(27), 1, 0)
                            .DiSig_29 = VarToHPUnsignedNum(DiSig(28), 1, 0)
                            .DiSig_30 = VarToHPUnsignedNum(DiSig(29), 1, 0)
                            .DiSig_31 = VarToHPUnsignedNum(DiSig(30), 1, 0)
                            .DiSig_32 = VarToHPUnsignedNum(DiSig(31), 1, 0)
                            .DiSig_33 = VarToHPUnsignedNum(DiSig(32), 1, 0)
                            .DiSig_34 = VarToHPUnsignedNum(DiSig(33), 1, 0)
                            .DiSig_35 = VarToHPUnsignedNum(DiSig(34), 1, 0)
                            .DiSig_36 = VarToHPUnsignedNum(DiSig(35), 1, 0)
                            .DiSig_37 = VarToHPUnsignedNum(DiSig(36), 1, 0)
                            .DiSig_38 = VarToHPUnsignedNum(DiSig(37), 1, 0)
                            .DiSig_39 = VarToHPUnsignedNum(DiSig(38), 1, 0)
                            .DiSig_40 = VarToHPUnsignedNum(DiSig(39), 1, 0)
                            .DiSig_41 = VarToHPUnsignedNum(DiSig(40), 1, 0)
                            .DiSig_42 = VarToHPUnsignedNum(DiSig(41), 1, 0)
                            .DiSig_43 = VarToHPUnsignedNum(DiSig(42), 1, 0)
                            .DiSig_44 = VarToHPUnsignedNum(DiSig(43), 1, 0)
                            .DiSig_45 = VarToHPUnsignedNum(DiSig(44), 1, 0)
                            .DiSig_46 = VarToHPUnsignedNum(DiSig(45), 1, 0)
                            .DiSig_47 = VarToHPUnsignedNum(DiSig(46), 1, 0)
                            .DiSig_48 = VarToHPUnsignedNum(DiSig(47), 1, 0)
                            .DiSig_49 = VarToHPUnsignedNum(DiSig(48), 1, 0)
                            .DiSig_50 = VarToHPUnsignedNum(DiSig(49), 1, 0)
                            .DiSig_51 = VarToHPUnsignedNum(DiSig(50), 1, 0)
                            .DiSig_52 = VarToHPUnsignedNum(DiSig(51), 1, 0)
                            .DiSig_53 = VarToHPUnsignedNum(DiSig(52), 1, 0)
                            .DiSig_54 = VarToHPUnsignedNum(DiSig(53), 1, 0)
                            .DiSig_55 = VarToHPUnsignedNum(DiSig(54), 1, 0)
                            .DiSig_56 = VarToHPUnsignedNum(DiSig(55), 1, 0)
                            .DiSig_57 = VarToHPUnsignedNum(DiSig(56), 1, 0)
                            .DiSig_58 = VarToHPUnsignedNum(DiSig(57), 1, 0)
                            .DiSig_59 = VarToHPUnsignedNum(DiSig(58), 1, 0)
                            .DiSig_60 = VarToHPUnsignedNum(DiSig(59), 1, 0)
                            .DiSig_61 = VarToHPUnsignedNum(DiSig(60), 1, 0)
                            .DiSig_62 = VarToHPUnsignedNum(DiSig(61), 1, 0)
                            .DiSig_63 = VarToHPUnsignedNum(DiSig(62), 1, 0)
                            .DiSig_64 = VarToHPUnsignedNum(DiSig(63), 1, 0)
                            .DiSig_65 = VarToHPUnsignedNum(DiSig(64), 1, 0)
                            .DiSig_66 = VarToHPUnsignedNum(DiSig(65), 1, 0)
                            .DiSig_67 = VarToHPUnsignedNum(DiSig(66), 1, 0)
                            .DiSig_68 = VarToHPUnsignedNum(DiSig(67), 1, 0)
                            ' Here DiSig(68) fills DiSig_69, following the same offset as every
                            ' other line in this block.
                            .DiSig_69 = VarToHPUnsignedNum(DiSig(68), 1, 0)
                            .DiSig_70 = VarToHPUnsignedNum(DiSig(69), 1, 0)
                            .DiSig_71 = VarToHPUnsignedNum(DiSig(70), 1, 0)
                            .DiSig_72 = VarToHPUnsignedNum(DiSig(71), 1, 0)
                            .DiSig_73 = VarToHPUnsignedNum(DiSig(72), 1, 0)
                            .DiSig_74 = VarToHPUnsignedNum(DiSig(73), 1, 0)
                            .DiSig_75 = VarToHPUnsignedNum(DiSig(74), 1, 0)
                            .DiSig_76 = VarToHPUnsignedNum(DiSig(75), 1, 0)
                            .DiSig_77 = VarToHPUnsignedNum(DiSig(76), 1, 0)
                            .DiSig_78 = VarToHPUnsignedNum(DiSig(77), 1, 0)
                            .DiSig_79 = VarToHPUnsignedNum(DiSig(78), 1, 0)
                            .DiSig_80 = VarToHPUnsignedNum(DiSig(79), 1, 0)
                            .DiSig_81 = VarToHPUnsignedNum(DiSig(80), 1, 0)
                            .DiSig_82 = VarToHPUnsignedNum(DiSig(81), 1, 0)
                            .DiSig_83 = VarToHPUnsignedNum(DiSig(82), 1, 0)
                            .DiSig_84 = VarToHPUnsignedNum(DiSig(83), 1, 0)
                            .DiSig_85 = VarToHPUnsignedNum(DiSig(84), 1, 0)
                            .DiSig_86 = VarToHPUnsignedNum(DiSig(85), 1, 0)
                            .DiSig_87 = VarToHPUnsignedNum(DiSig(86), 1, 0)
                            .DiSig_88 = VarToHPUnsignedNum(DiSig(87), 1, 0)
                            .DiSig_89 = VarToHPUnsignedNum(DiSig(88), 1, 0)
                            .DiSig_90 = VarToHPUnsignedNum(DiSig(89), 1, 0)
                            .DiSig_91 = VarToHPUnsignedNum(DiSig(90), 1, 0)
                            .DiSig_92 = VarToHPUnsignedNum(DiSig(91), 1, 0)
                            .DiSig_93 = VarToHPUnsignedNum(DiSig(92), 1, 0)
                            .DiSig_94 = VarToHPUnsignedNum(DiSig(93), 1, 0)
                            .DiSig_95 = VarToHPUnsignedNum(DiSig(94), 1, 0)
                            .DiSig_96 = VarToHPUnsignedNum(DiSig(95), 1, 0)
                            .DiSig_97 = VarToHPUnsignedNum(DiSig(96), 1, 0)
                            .DiSig_98 = VarToHPUnsignedNum(DiSig(97), 1, 0)
                            .DiSig_99 = VarToHPUnsignedNum(DiSig(98), 1, 0)
                            ' DiSig(99) is the last value read in this branch, so the 100-element
                            ' requirement on DiSig applies to both layouts.
                            .DiSig_100 = VarToHPUnsignedNum(DiSig(99), 1, 0)

                            'Bcname (96 bytes)	Array of 12 elements with 8 bytes.
                            If Bcname(0) IsNot Nothing Then
                                ' The Bcname slots are handled as in the QDBI branch. Each slot is
                                ' padded to eight characters, so "BEN" becomes "BEN" followed by
                                ' five spaces, and a Nothing slot becomes eight spaces.
                                .Bcname_1 = VBStrToHPStr(Bcname(0).PadRight(8), 8)
                            Else
                                .Bcname_1 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(1) IsNot Nothing Then
                                .Bcname_2 = VBStrToHPStr(Bcname(1).PadRight(8), 8)
                            Else
                                .Bcname_2 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(2) IsNot Nothing Then
                                .Bcname_3 = VBStrToHPStr(Bcname(2).PadRight(8), 8)
                            Else
                                .Bcname_3 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(3) IsNot Nothing Then
                                .Bcname_4 = VBStrToHPStr(Bcname(3).PadRight(8), 8)
                            Else
                                .Bcname_4 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(4) IsNot Nothing Then
                                .Bcname_5 = VBStrToHPStr(Bcname(4).PadRight(8), 8)
                            Else
                                .Bcname_5 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(5) IsNot Nothing Then
                                .Bcname_6 = VBStrToHPStr(Bcname(5).PadRight(8), 8)
                            Else
                                .Bcname_6 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(6) IsNot Nothing Then
                                .Bcname_7 = VBStrToHPStr(Bcname(6).PadRight(8), 8)
                            Else
                                .Bcname_7 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(7) IsNot Nothing Then
                                .Bcname_8 = VBStrToHPStr(Bcname(7).PadRight(8), 8)
                            Else
                                .Bcname_8 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(8) IsNot Nothing Then
                                .Bcname_9 = VBStrToHPStr(Bcname(8).PadRight(8), 8)
                            Else
                                .Bcname_9 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(9) IsNot Nothing Then
                                .Bcname_10 = VBStrToHPStr(Bcname(9).PadRight(8), 8)
                            Else
                                .Bcname_10 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(10) IsNot Nothing Then
                                .Bcname_11 = VBStrToHPStr(Bcname(10).PadRight(8), 8)
                            Else
                                .Bcname_11 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Bcname(11) IsNot Nothing Then
                                ' Bcname(11) fills the twelfth and final Bcname field of this
                                ' image.
                                .Bcname_12 = VBStrToHPStr(Bcname(11).PadRight(8), 8)
                            Else
                                .Bcname_12 = VBStrToHPStr(Space(8), 8)
                            End If

                            'Filler  (4 bytes)
                            If Filler IsNot Nothing Then
                                ' Filler is padded to four characters here as well, and a Nothing
                                ' Filler becomes four spaces.
                                .Filler = VBStrToHPStr(Filler.PadRight(4), 4)
                            Else
                                .Filler = VBStrToHPStr(Space(4), 4)
                            End If

                            'AuditId     (8 bytes)
                            If AuditId IsNot Nothing Then
                                .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = VBStrToHPStr(Space(4), 4)
                            End If

                            'AuditDate    caUnsigned (4 bytes) 
                            .AuditDate = VBDateToCOMP(AuditDate)

                            'AuditTime           (4 bytes) 
                            .AuditTime = VarToCOMP(AuditTime, 8, 0)

                        End With


                        'follow HPimage order of structure variables
                        AsString = sHPInt.AsString

                    Catch err As Exception

                        ' Failures in this branch are reported the same way as in the QDBI branch:
                        ' a modal message box first, then an ApplicationException. Both branches
                        ' use the same message text, so the text alone does not show which layout
                        ' was being built when the error occurred.
                        MsgBox("Error in public AsString.  " & _
                               "Class>PERPAY and structure>BENEFIT_CTL.  " & _
                               "message>" & err.Message.ToString & _
                               "<stacktrace>" & err.StackTrace.ToString)

                        'then throw new application exception
                        Throw New System.ApplicationException("Error in public AsString.  " & _
                                                              "Class>PERPAY and structure>BENEFIT_CTL.  " & _
                                                              "message>" & err.Message.ToString & _
                                                              "<stacktrace>" & err.StackTrace.ToString)
                    End Try

            End Select

        End Function


    End Structure

End Class
