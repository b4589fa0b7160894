Imports System
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports LorroZo.TELTANORNetBase
Imports System.IO.Path

Partial Public Class PERPAY
    Partial Public Structure M_PAY_NAME
        Implements IMasterfileRetriever


	''' <summary>
	''' Builds one record of this pay-name master in a fixed-width text layout and returns it. The
	''' format code picks the layout, and only "QDBI" selects the first one. Every other code,
	''' including an empty one, selects the second. Both layouts fill the same fields in the same
	''' order. They differ in four places: how Yr is converted and how wide it is, the width of
	''' AuditId (8 or 4), and which converters turn AuditDate and AuditTime into record form. On any
	''' failure the user sees a message box and the caller gets an ApplicationException. No partial
	''' string is ever returned.
	''' </summary>
	Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trim and UCase let " qdbi " select the first layout as well. In Visual Basic, the =
            ' comparison on the next line treats Nothing as an empty string. So a null format code
            ' does not throw there; it falls through to the second layout.
            Dim IFormat As String = Trim(UCase(DataFormatString))
            ' After normalizing, the match must be exact. Trim removes blanks only at the ends, so
            ' "Q DBI" or "QDBI2" quietly take the second layout, with no error to show the code
            ' was not recognised.
            If IFormat = "QDBI" Then
                ' This Try spans every field conversion and the final AsString. A bad array, a
                ' converter error or any other exception ends at the Catch below, and nothing is
                ' returned.
                Try
                    ' All fields are written into sQDBIInt, and the result is read from it only at
                    ' the Return after the last assignment. A field added to this layout must be
                    ' assigned before that Return, or the returned text will not carry this
                    ' record's value for it.
                    With sQDBIInt
                        ' Every text field follows the same rule. Nothing becomes spaces at the
                        ' field's full width. Any other value is padded on the right with spaces
                        ' up to that width. An empty string pads to the same spaces as Nothing, so
                        ' the record cannot tell the two apart. For example, a SeqNo of "7" is
                        ' passed as "7 " and a null SeqNo as two spaces.
                        If Not SeqNo Is Nothing Then
                            ' PadRight only ever lengthens a string and never shortens it. A SeqNo
                            ' of "123" reaches the converter as three characters, with a width
                            ' argument of 2. What becomes of the extra character is up to
                            ' VBStrToHPStr, not this method.
                            .SeqNo = QSSHPNET.VBStrToHPStr(SeqNo.PadRight(2), 2)
                        Else
                            ' The Else is needed because PadRight is an instance method. Calling
                            ' it on a null SeqNo would throw a NullReferenceException and send the
                            ' whole record to the Catch, so Space(2) builds the same two blanks
                            ' without touching SeqNo.
                            .SeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' In this layout Yr is four characters wide and goes through
                        ' VBStrToQDBIYear with "XXXX", not through the plain text converter. The
                        ' second layout treats Yr as a two-character text field instead. So a Yr
                        ' value shaped for one layout cannot be assumed to suit the other.
                        If Not Yr Is Nothing Then
                            ' A two-character Yr gains two trailing spaces here. For example, "ab"
                            ' is passed as "ab  ".
                            .Yr = QSSHPNET.VBStrToQDBIYear(Yr.PadRight(4), "XXXX")
                        Else
                            ' A null Yr is not skipped. Four spaces are passed to VBStrToQDBIYear,
                            ' so that converter's handling of a blank value decides what this
                            ' field holds.
                            .Yr = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        ' Paynam is six characters wide in both layouts. For example, "ABC" is
                        ' passed as "ABC   ".
                        If Not Paynam Is Nothing Then
                            ' The width 6 appears three times for this field: in PadRight, in
                            ' Space(6) below, and as the converter's second argument. Changing
                            ' Paynam's width means changing all three in both layouts. Otherwise a
                            ' null Paynam and a non-null Paynam would reach VBStrToHPStr at
                            ' different lengths.
                            .Paynam = QSSHPNET.VBStrToHPStr(Paynam.PadRight(6), 6)
                        Else
                            ' With SeqNo, Yr and Paynam done, the padded widths handed to the
                            ' converters in this layout add up to 2 + 4 + 6 = 12 characters.
                            .Paynam = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Ps is read by fixed index 0 through 9 into Ps_1 through Ps_10, so each
                        ' field number is the index plus one. Ps must be set and hold at least 10
                        ' elements. If Ps is Nothing, indexing throws a NullReferenceException; if
                        ' it is shorter, an IndexOutOfRangeException. Either one lands in the
                        ' Catch. A single element that is Nothing is allowed and becomes six
                        ' spaces. Elements past index 9 are never read.
                        If Not Ps(0) Is Nothing Then
                            ' The ten Ps fields take 10 × 6 = 60 padded characters in total.
                            .Ps_1 = QSSHPNET.VBStrToHPStr(Ps(0).PadRight(6), 6)
                        Else
                            ' A null Ps(0) takes this branch and becomes six blanks. After Ps_1,
                            ' the running total of padded widths in this layout is 12 + 6 = 18.
                            .Ps_1 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Each Ps element is tested on its own, so one null slot does not blank
                        ' its neighbours. For example, Ps(0) = "A" and Ps(1) = Nothing give "A
                        ' " for Ps_1 and six blanks for Ps_2.
                        If Not Ps(1) Is Nothing Then
                            ' PadRight adds blanks only on the right and keeps leading ones, so
                            ' Ps(1) = " B" is passed as " B    ", not as "B     ".
                            .Ps_2 = QSSHPNET.VBStrToHPStr(Ps(1).PadRight(6), 6)
                        Else
                            ' Ps_2 brings the Ps text to 2 × 6 = 12 characters and the running
                            ' total to 24.
                            .Ps_2 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' If Ps holds only two elements, indexes 0 and 1, this test on Ps(2) is
                        ' the first to fail. Ps_1 and Ps_2 have been assigned by then, but the
                        ' IndexOutOfRangeException goes to the Catch and this call returns no
                        ' string.
                        If Not Ps(2) Is Nothing Then
                            ' Ps(2) fills Ps_3, and the running total after it is 12 + 3 × 6 = 30.
                            .Ps_3 = QSSHPNET.VBStrToHPStr(Ps(2).PadRight(6), 6)
                        Else
                            .Ps_3 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' The index inside Ps( ) must stay one below the suffix after Ps_, so
                        ' Ps(3) belongs with Ps_4. Swapping two suffixes would move values between
                        ' fields without raising any error.
                        If Not Ps(3) Is Nothing Then
                            ' After Ps_4 the running total in this layout is 36.
                            .Ps_4 = QSSHPNET.VBStrToHPStr(Ps(3).PadRight(6), 6)
                        Else
                            .Ps_4 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Ps(4) feeds Ps_5, the midpoint of the ten Ps fields, which is 5 × 6 = 30
                        ' characters of Ps text and 42 in total.
                        If Not Ps(4) Is Nothing Then
                            .Ps_5 = QSSHPNET.VBStrToHPStr(Ps(4).PadRight(6), 6)
                        Else
                            .Ps_5 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ps(5) Is Nothing Then
                            ' An element longer than six characters, such as "ABCDEFGH", is not
                            ' shortened by PadRight. It reaches VBStrToHPStr with eight characters
                            ' against a width of 6, and the result depends on that converter.
                            .Ps_6 = QSSHPNET.VBStrToHPStr(Ps(5).PadRight(6), 6)
                        Else
                            .Ps_6 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ps(6) Is Nothing Then
                            ' Ps(6) fills Ps_7, and the running total after it is 12 + 7 × 6 = 54.
                            .Ps_7 = QSSHPNET.VBStrToHPStr(Ps(6).PadRight(6), 6)
                        Else
                            .Ps_7 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ps(7) Is Nothing Then
                            ' Ps(7) fills Ps_8, so 8 × 6 = 48 characters of Ps text have now been
                            ' passed, 60 in total.
                            .Ps_8 = QSSHPNET.VBStrToHPStr(Ps(7).PadRight(6), 6)
                        Else
                            .Ps_8 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ps(8) Is Nothing Then
                            ' Ps(8) fills Ps_9, the second-to-last Ps field, bringing the running
                            ' total to 66.
                            .Ps_9 = QSSHPNET.VBStrToHPStr(Ps(8).PadRight(6), 6)
                        Else
                            .Ps_9 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Ps(9) is the last Ps element this layout reads, and it fills Ps_10.
                        If Not Ps(9) Is Nothing Then
                            .Ps_10 = QSSHPNET.VBStrToHPStr(Ps(9).PadRight(6), 6)
                        Else
                            ' After Ps_10 the running total in this layout is 12 + 60 = 72, and
                            ' the Pc block counts on from there.
                            .Ps_10 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Pc is read by fixed index 0 through 99 into Pc_1 through Pc_100, again
                        ' with each field number one above its index. Pc must be set and hold at
                        ' least 100 elements, or the lookup throws into the Catch. A single
                        ' element that is Nothing becomes two spaces. Index 100 and above is never
                        ' read.
                        If Not Pc(0) Is Nothing Then
                            ' Each Pc field is two characters wide, so the hundred of them take
                            ' 100 × 2 = 200 padded characters. For example, Pc(0) = "A" is passed
                            ' as "A " into Pc_1.
                            .Pc_1 = QSSHPNET.VBStrToHPStr(Pc(0).PadRight(2), 2)
                        Else
                            ' Like the other blank branches, Space(2) matches both the PadRight
                            ' width and the converter's width argument. After Pc_1 the running
                            ' total is 72 + 2 = 74.
                            .Pc_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' A one-character code is left-aligned in its two characters. Pc(1) = "7"
                        ' is passed as "7 ", while Pc(1) = " 7" stays " 7" because PadRight leaves
                        ' leading blanks alone.
                        If Not Pc(1) Is Nothing Then
                            .Pc_2 = QSSHPNET.VBStrToHPStr(Pc(1).PadRight(2), 2)
                        Else
                            .Pc_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' A code longer than two characters, such as "ABC", is passed whole with a
                        ' width of 2, because PadRight never shortens a string.
                        If Not Pc(2) Is Nothing Then
                            .Pc_3 = QSSHPNET.VBStrToHPStr(Pc(2).PadRight(2), 2)
                        Else
                            .Pc_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(3) Is Nothing Then
                            ' Pc(3) fills Pc_4, and after it the Pc text totals 4 × 2 = 8
                            ' characters.
                            .Pc_4 = QSSHPNET.VBStrToHPStr(Pc(3).PadRight(2), 2)
                        Else
                            .Pc_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(4) Is Nothing Then
                            ' Pc(4) fills Pc_5, bringing the running total in this layout to 72 +
                            ' 10 = 82.
                            .Pc_5 = QSSHPNET.VBStrToHPStr(Pc(4).PadRight(2), 2)
                        Else
                            .Pc_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(5) Is Nothing Then
                            .Pc_6 = QSSHPNET.VBStrToHPStr(Pc(5).PadRight(2), 2)
                        Else
                            .Pc_6 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(6) Is Nothing Then
                            ' Pc(6) fills Pc_7. Each Pc element is tested separately, so a null
                            ' here does not affect Pc_6 or Pc_8.
                            .Pc_7 = QSSHPNET.VBStrToHPStr(Pc(6).PadRight(2), 2)
                        Else
                            .Pc_7 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(7) Is Nothing Then
                            .Pc_8 = QSSHPNET.VBStrToHPStr(Pc(7).PadRight(2), 2)
                        Else
                            .Pc_8 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(8) Is Nothing Then
                            .Pc_9 = QSSHPNET.VBStrToHPStr(Pc(8).PadRight(2), 2)
                        Else
                            .Pc_9 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(9) Is Nothing Then
                            ' Pc(9) fills Pc_10. The first ten codes take 20 characters, and the
                            ' running total reaches 92.
                            .Pc_10 = QSSHPNET.VBStrToHPStr(Pc(9).PadRight(2), 2)
                        Else
                            .Pc_10 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Pc(10) goes to Pc_11, not Pc_10. When editing a single entry in this
                        ' run, keep the one-step offset between index and field name.
                        If Not Pc(10) Is Nothing Then
                            ' Pc(10) fills Pc_11. An array of exactly ten elements has already
                            ' failed at the Pc(10) test just above, after Pc_1 to Pc_10 were
                            ' assigned.
                            .Pc_11 = QSSHPNET.VBStrToHPStr(Pc(10).PadRight(2), 2)
                        Else
                            .Pc_11 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(11) Is Nothing Then
                            .Pc_12 = QSSHPNET.VBStrToHPStr(Pc(11).PadRight(2), 2)
                        Else
                            .Pc_12 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(12) Is Nothing Then
                            .Pc_13 = QSSHPNET.VBStrToHPStr(Pc(12).PadRight(2), 2)
                        Else
                            .Pc_13 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(13) Is Nothing Then
                            .Pc_14 = QSSHPNET.VBStrToHPStr(Pc(13).PadRight(2), 2)
                        Else
                            .Pc_14 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(14) Is Nothing Then
                            ' Pc(14) fills Pc_15, so 15 codes and 30 characters are in the Pc
                            ' block, and the running total is 102.
                            .Pc_15 = QSSHPNET.VBStrToHPStr(Pc(14).PadRight(2), 2)
                        Else
                            .Pc_15 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(15) Is Nothing Then
                            .Pc_16 = QSSHPNET.VBStrToHPStr(Pc(15).PadRight(2), 2)
                        Else
                            .Pc_16 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(16) Is Nothing Then
                            .Pc_17 = QSSHPNET.VBStrToHPStr(Pc(16).PadRight(2), 2)
                        Else
                            .Pc_17 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(17) Is Nothing Then
                            .Pc_18 = QSSHPNET.VBStrToHPStr(Pc(17).PadRight(2), 2)
                        Else
                            .Pc_18 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(18) Is Nothing Then
                            .Pc_19 = QSSHPNET.VBStrToHPStr(Pc(18).PadRight(2), 2)
                        Else
                            .Pc_19 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(19) Is Nothing Then
                            ' Pc(19) fills Pc_20. The first 20 codes take 40 characters, for a
                            ' running total of 112.
                            .Pc_20 = QSSHPNET.VBStrToHPStr(Pc(19).PadRight(2), 2)
                        Else
                            .Pc_20 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' An array sized for 20 codes, indexes 0 to 19, stops at this test on
                        ' Pc(20) with an IndexOutOfRangeException. Only an array of at least 100
                        ' elements gets through the whole run.
                        If Not Pc(20) Is Nothing Then
                            .Pc_21 = QSSHPNET.VBStrToHPStr(Pc(20).PadRight(2), 2)
                        Else
                            .Pc_21 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(21) Is Nothing Then
                            .Pc_22 = QSSHPNET.VBStrToHPStr(Pc(21).PadRight(2), 2)
                        Else
                            .Pc_22 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(22) Is Nothing Then
                            .Pc_23 = QSSHPNET.VBStrToHPStr(Pc(22).PadRight(2), 2)
                        Else
                            .Pc_23 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(23) Is Nothing Then
                            .Pc_24 = QSSHPNET.VBStrToHPStr(Pc(23).PadRight(2), 2)
                        Else
                            .Pc_24 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(24) Is Nothing Then
                            ' Pc(24) fills Pc_25, a quarter of the way through: 25 × 2 = 50
                            ' characters of Pc text and 122 in total.
                            .Pc_25 = QSSHPNET.VBStrToHPStr(Pc(24).PadRight(2), 2)
                        Else
                            .Pc_25 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(25) Is Nothing Then
                            .Pc_26 = QSSHPNET.VBStrToHPStr(Pc(25).PadRight(2), 2)
                        Else
                            .Pc_26 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(26) Is Nothing Then
                            .Pc_27 = QSSHPNET.VBStrToHPStr(Pc(26).PadRight(2), 2)
                        Else
                            .Pc_27 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(27) Is Nothing Then
                            .Pc_28 = QSSHPNET.VBStrToHPStr(Pc(27).PadRight(2), 2)
                        Else
                            .Pc_28 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(28) Is Nothing Then
                            .Pc_29 = QSSHPNET.VBStrToHPStr(Pc(28).PadRight(2), 2)
                        Else
                            .Pc_29 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(29) Is Nothing Then
                            ' Pc(29) fills Pc_30, and the running total is 72 + 60 = 132.
                            .Pc_30 = QSSHPNET.VBStrToHPStr(Pc(29).PadRight(2), 2)
                        Else
                            .Pc_30 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(30) Is Nothing Then
                            .Pc_31 = QSSHPNET.VBStrToHPStr(Pc(30).PadRight(2), 2)
                        Else
                            .Pc_31 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(31) Is Nothing Then
                            .Pc_32 = QSSHPNET.VBStrToHPStr(Pc(31).PadRight(2), 2)
                        Else
                            .Pc_32 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(32) Is Nothing Then
                            .Pc_33 = QSSHPNET.VBStrToHPStr(Pc(32).PadRight(2), 2)
                        Else
                            .Pc_33 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(33) Is Nothing Then
                            .Pc_34 = QSSHPNET.VBStrToHPStr(Pc(33).PadRight(2), 2)
                        Else
                            .Pc_34 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(34) Is Nothing Then
                            ' Pc(34) fills Pc_35, and the running total is 142.
                            .Pc_35 = QSSHPNET.VBStrToHPStr(Pc(34).PadRight(2), 2)
                        Else
                            .Pc_35 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(35) Is Nothing Then
                            .Pc_36 = QSSHPNET.VBStrToHPStr(Pc(35).PadRight(2), 2)
                        Else
                            .Pc_36 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(36) Is Nothing Then
                            .Pc_37 = QSSHPNET.VBStrToHPStr(Pc(36).PadRight(2), 2)
                        Else
                            .Pc_37 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(37) Is Nothing Then
                            .Pc_38 = QSSHPNET.VBStrToHPStr(Pc(37).PadRight(2), 2)
                        Else
                            .Pc_38 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(38) Is Nothing Then
                            .Pc_39 = QSSHPNET.VBStrToHPStr(Pc(38).PadRight(2), 2)
                        Else
                            .Pc_39 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(39) Is Nothing Then
                            ' Pc(39) fills Pc_40, which is 80 characters of Pc text and 152 in
                            ' total.
                            .Pc_40 = QSSHPNET.VBStrToHPStr(Pc(39).PadRight(2), 2)
                        Else
                            .Pc_40 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(40) Is Nothing Then
                            .Pc_41 = QSSHPNET.VBStrToHPStr(Pc(40).PadRight(2), 2)
                        Else
                            .Pc_41 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(41) Is Nothing Then
                            .Pc_42 = QSSHPNET.VBStrToHPStr(Pc(41).PadRight(2), 2)
                        Else
                            .Pc_42 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(42) Is Nothing Then
                            .Pc_43 = QSSHPNET.VBStrToHPStr(Pc(42).PadRight(2), 2)
                        Else
                            .Pc_43 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(43) Is Nothing Then
                            .Pc_44 = QSSHPNET.VBStrToHPStr(Pc(43).PadRight(2), 2)
                        Else
                            .Pc_44 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(44) Is Nothing Then
                            ' Pc(44) fills Pc_45, and the running total is 162.
                            .Pc_45 = QSSHPNET.VBStrToHPStr(Pc(44).PadRight(2), 2)
                        Else
                            .Pc_45 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(45) Is Nothing Then
                            .Pc_46 = QSSHPNET.VBStrToHPStr(Pc(45).PadRight(2), 2)
                        Else
                            .Pc_46 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(46) Is Nothing Then
                            .Pc_47 = QSSHPNET.VBStrToHPStr(Pc(46).PadRight(2), 2)
                        Else
                            .Pc_47 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(47) Is Nothing Then
                            .Pc_48 = QSSHPNET.VBStrToHPStr(Pc(47).PadRight(2), 2)
                        Else
                            .Pc_48 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(48) Is Nothing Then
                            .Pc_49 = QSSHPNET.VBStrToHPStr(Pc(48).PadRight(2), 2)
                        Else
                            .Pc_49 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(49) Is Nothing Then
                            ' Pc(49) fills Pc_50, the halfway point: 50 codes, 100 characters of
                            ' Pc text, and 172 in total.
                            .Pc_50 = QSSHPNET.VBStrToHPStr(Pc(49).PadRight(2), 2)
                        Else
                            .Pc_50 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' An array of 50 elements, indexes 0 to 49, gets this far and then fails
                        ' at this test on Pc(50). The Catch runs, so the 50 Pc fields already
                        ' assigned are not returned by this call.
                        If Not Pc(50) Is Nothing Then
                            .Pc_51 = QSSHPNET.VBStrToHPStr(Pc(50).PadRight(2), 2)
                        Else
                            .Pc_51 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(51) Is Nothing Then
                            .Pc_52 = QSSHPNET.VBStrToHPStr(Pc(51).PadRight(2), 2)
                        Else
                            .Pc_52 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(52) Is Nothing Then
                            .Pc_53 = QSSHPNET.VBStrToHPStr(Pc(52).PadRight(2), 2)
                        Else
                            .Pc_53 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(53) Is Nothing Then
                            .Pc_54 = QSSHPNET.VBStrToHPStr(Pc(53).PadRight(2), 2)
                        Else
                            .Pc_54 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(54) Is Nothing Then
                            ' Pc(54) fills Pc_55, and the running total is 182.
                            .Pc_55 = QSSHPNET.VBStrToHPStr(Pc(54).PadRight(2), 2)
                        Else
                            .Pc_55 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(55) Is Nothing Then
                            .Pc_56 = QSSHPNET.VBStrToHPStr(Pc(55).PadRight(2), 2)
                        Else
                            .Pc_56 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(56) Is Nothing Then
                            .Pc_57 = QSSHPNET.VBStrToHPStr(Pc(56).PadRight(2), 2)
                        Else
                            .Pc_57 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(57) Is Nothing Then
                            .Pc_58 = QSSHPNET.VBStrToHPStr(Pc(57).PadRight(2), 2)
                        Else
                            .Pc_58 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(58) Is Nothing Then
                            .Pc_59 = QSSHPNET.VBStrToHPStr(Pc(58).PadRight(2), 2)
                        Else
                            .Pc_59 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(59) Is Nothing Then
                            ' Pc(59) fills Pc_60, which is 120 characters of Pc text and 192 in
                            ' total.
                            .Pc_60 = QSSHPNET.VBStrToHPStr(Pc(59).PadRight(2), 2)
                        Else
                            .Pc_60 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(60) Is Nothing Then
                            .Pc_61 = QSSHPNET.VBStrToHPStr(Pc(60).PadRight(2), 2)
                        Else
                            .Pc_61 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(61) Is Nothing Then
                            .Pc_62 = QSSHPNET.VBStrToHPStr(Pc(61).PadRight(2), 2)
                        Else
                            .Pc_62 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(62) Is Nothing Then
                            .Pc_63 = QSSHPNET.VBStrToHPStr(Pc(62).PadRight(2), 2)
                        Else
                            .Pc_63 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(63) Is Nothing Then
                            .Pc_64 = QSSHPNET.VBStrToHPStr(Pc(63).PadRight(2), 2)
                        Else
                            .Pc_64 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(64) Is Nothing Then
                            ' Pc(64) fills Pc_65, and the running total is 202.
                            .Pc_65 = QSSHPNET.VBStrToHPStr(Pc(64).PadRight(2), 2)
                        Else
                            .Pc_65 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(65) Is Nothing Then
                            .Pc_66 = QSSHPNET.VBStrToHPStr(Pc(65).PadRight(2), 2)
                        Else
                            .Pc_66 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(66) Is Nothing Then
                            .Pc_67 = QSSHPNET.VBStrToHPStr(Pc(66).PadRight(2), 2)
                        Else
                            .Pc_67 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(67) Is Nothing Then
                            .Pc_68 = QSSHPNET.VBStrToHPStr(Pc(67).PadRight(2), 2)
                        Else
                            .Pc_68 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(68) Is Nothing Then
                            .Pc_69 = QSSHPNET.VBStrToHPStr(Pc(68).PadRight(2), 2)
                        Else
                            .Pc_69 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(69) Is Nothing Then
                            ' Pc(69) fills Pc_70, and the running total is 212.
                            .Pc_70 = QSSHPNET.VBStrToHPStr(Pc(69).PadRight(2), 2)
                        Else
                            .Pc_70 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(70) Is Nothing Then
                            .Pc_71 = QSSHPNET.VBStrToHPStr(Pc(70).PadRight(2), 2)
                        Else
                            .Pc_71 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(71) Is Nothing Then
                            .Pc_72 = QSSHPNET.VBStrToHPStr(Pc(71).PadRight(2), 2)
                        Else
                            .Pc_72 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(72) Is Nothing Then
                            .Pc_73 = QSSHPNET.VBStrToHPStr(Pc(72).PadRight(2), 2)
                        Else
                            .Pc_73 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(73) Is Nothing Then
                            .Pc_74 = QSSHPNET.VBStrToHPStr(Pc(73).PadRight(2), 2)
                        Else
                            .Pc_74 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(74) Is Nothing Then
                            ' Pc(74) fills Pc_75, three quarters of the way through: 150
                            ' characters of Pc text and 222 in total.
                            .Pc_75 = QSSHPNET.VBStrToHPStr(Pc(74).PadRight(2), 2)
                        Else
                            .Pc_75 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(75) Is Nothing Then
                            .Pc_76 = QSSHPNET.VBStrToHPStr(Pc(75).PadRight(2), 2)
                        Else
                            .Pc_76 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(76) Is Nothing Then
                            .Pc_77 = QSSHPNET.VBStrToHPStr(Pc(76).PadRight(2), 2)
                        Else
                            .Pc_77 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(77) Is Nothing Then
                            .Pc_78 = QSSHPNET.VBStrToHPStr(Pc(77).PadRight(2), 2)
                        Else
                            .Pc_78 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(78) Is Nothing Then
                            .Pc_79 = QSSHPNET.VBStrToHPStr(Pc(78).PadRight(2), 2)
                        Else
                            .Pc_79 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(79) Is Nothing Then
                            ' Pc(79) fills Pc_80, and the running total is 232.
                            .Pc_80 = QSSHPNET.VBStrToHPStr(Pc(79).PadRight(2), 2)
                        Else
                            .Pc_80 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(80) Is Nothing Then
                            .Pc_81 = QSSHPNET.VBStrToHPStr(Pc(80).PadRight(2), 2)
                        Else
                            .Pc_81 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(81) Is Nothing Then
                            .Pc_82 = QSSHPNET.VBStrToHPStr(Pc(81).PadRight(2), 2)
                        Else
                            .Pc_82 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(82) Is Nothing Then
                            .Pc_83 = QSSHPNET.VBStrToHPStr(Pc(82).PadRight(2), 2)
                        Else
                            .Pc_83 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(83) Is Nothing Then
                            .Pc_84 = QSSHPNET.VBStrToHPStr(Pc(83).PadRight(2), 2)
                        Else
                            .Pc_84 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(84) Is Nothing Then
                            ' Pc(84) fills Pc_85, and the running total is 242.
                            .Pc_85 = QSSHPNET.VBStrToHPStr(Pc(84).PadRight(2), 2)
                        Else
                            .Pc_85 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(85) Is Nothing Then
                            .Pc_86 = QSSHPNET.VBStrToHPStr(Pc(85).PadRight(2), 2)
                        Else
                            .Pc_86 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(86) Is Nothing Then
                            .Pc_87 = QSSHPNET.VBStrToHPStr(Pc(86).PadRight(2), 2)
                        Else
                            .Pc_87 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(87) Is Nothing Then
                            .Pc_88 = QSSHPNET.VBStrToHPStr(Pc(87).PadRight(2), 2)
                        Else
                            .Pc_88 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(88) Is Nothing Then
                            .Pc_89 = QSSHPNET.VBStrToHPStr(Pc(88).PadRight(2), 2)
                        Else
                            .Pc_89 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(89) Is Nothing Then
                            ' Pc(89) fills Pc_90, which is 180 characters of Pc text and 252 in
                            ' total.
                            .Pc_90 = QSSHPNET.VBStrToHPStr(Pc(89).PadRight(2), 2)
                        Else
                            .Pc_90 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(90) Is Nothing Then
                            .Pc_91 = QSSHPNET.VBStrToHPStr(Pc(90).PadRight(2), 2)
                        Else
                            .Pc_91 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(91) Is Nothing Then
                            .Pc_92 = QSSHPNET.VBStrToHPStr(Pc(91).PadRight(2), 2)
                        Else
                            .Pc_92 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(92) Is Nothing Then
                            .Pc_93 = QSSHPNET.VBStrToHPStr(Pc(92).PadRight(2), 2)
                        Else
                            .Pc_93 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(93) Is Nothing Then
                            .Pc_94 = QSSHPNET.VBStrToHPStr(Pc(93).PadRight(2), 2)
                        Else
                            .Pc_94 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(94) Is Nothing Then
                            ' Pc(94) fills Pc_95, and the running total is 262.
                            .Pc_95 = QSSHPNET.VBStrToHPStr(Pc(94).PadRight(2), 2)
                        Else
                            .Pc_95 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(95) Is Nothing Then
                            .Pc_96 = QSSHPNET.VBStrToHPStr(Pc(95).PadRight(2), 2)
                        Else
                            .Pc_96 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(96) Is Nothing Then
                            .Pc_97 = QSSHPNET.VBStrToHPStr(Pc(96).PadRight(2), 2)
                        Else
                            .Pc_97 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(97) Is Nothing Then
                            ' Pc(97) fills Pc_98, and the running total is 268.
                            .Pc_98 = QSSHPNET.VBStrToHPStr(Pc(97).PadRight(2), 2)
                        Else
                            .Pc_98 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(98) Is Nothing Then
                            ' Pc(98) fills Pc_99. An array of 99 elements, indexes 0 to 98, passes
                            ' every test up to here and fails only at the Pc(99) test below.
                            .Pc_99 = QSSHPNET.VBStrToHPStr(Pc(98).PadRight(2), 2)
                        Else
                            .Pc_99 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Pc(99) is the highest index read, so an array of exactly 100 elements is
                        ' enough.
                        If Not Pc(99) Is Nothing Then
                            ' Pc(99) fills Pc_100. This closes the Pc block at 200 characters and
                            ' brings the running total to 72 + 200 = 272.
                            .Pc_100 = QSSHPNET.VBStrToHPStr(Pc(99).PadRight(2), 2)
                        Else
                            ' A null Pc(99) still gives two blanks here. The array must reach
                            ' index 99 even when the last code is unused, because the test above
                            ' reads that slot regardless.
                            .Pc_100 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' CancelApd, IgnoreSpecialTax, User1 and PrintLeave are one character
                        ' wide. Nothing or "" becomes a single space. A longer value, for example
                        ' "YN", is passed whole with a width of 1, because PadRight does not cut
                        ' it down.
                        If Not CancelApd Is Nothing Then
                            ' A one-character value such as "Y" already meets width 1, so
                            ' PadRight(1) returns it unchanged. After this flag the running total
                            ' is 272 + 1 = 273.
                            .CancelApd = QSSHPNET.VBStrToHPStr(CancelApd.PadRight(1), 1)
                        Else
                            ' Space(1) is a single blank, the same string "".PadRight(1) would
                            ' give, so a null CancelApd and an empty one look alike to the
                            ' converter.
                            .CancelApd = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not IgnoreSpecialTax Is Nothing Then
                            ' IgnoreSpecialTax is converted right after CancelApd, and the running
                            ' total reaches 274.
                            .IgnoreSpecialTax = QSSHPNET.VBStrToHPStr(IgnoreSpecialTax.PadRight(1), 1)
                        Else
                            .IgnoreSpecialTax = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not User1 Is Nothing Then
                            ' User1 takes the third one-character slot, bringing the running total
                            ' to 275.
                            .User1 = QSSHPNET.VBStrToHPStr(User1.PadRight(1), 1)
                        Else
                            .User1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PrintLeave Is Nothing Then
                            ' PrintLeave is the last of the four flags. Together they add 4
                            ' characters, for 276.
                            .PrintLeave = QSSHPNET.VBStrToHPStr(PrintLeave.PadRight(1), 1)
                        Else
                            .PrintLeave = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' User3 and User4 are two characters wide in both layouts.
                        If Not User3 Is Nothing Then
                            ' User3 = "A" is passed as "A ". With User3 the running total is 278.
                            .User3 = QSSHPNET.VBStrToHPStr(User3.PadRight(2), 2)
                        Else
                            .User3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not User4 Is Nothing Then
                            ' User4 brings the running total to 280.
                            .User4 = QSSHPNET.VBStrToHPStr(User4.PadRight(2), 2)
                        Else
                            .User4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' PdcRuleSet is six characters wide in both layouts.
                        If Not PdcRuleSet Is Nothing Then
                            ' PdcRuleSet = "R1" is passed as "R1    ", two characters and four
                            ' blanks, and the running total becomes 286.
                            .PdcRuleSet = QSSHPNET.VBStrToHPStr(PdcRuleSet.PadRight(6), 6)
                        Else
                            .PdcRuleSet = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Rfu is the widest text field, at 22 characters. When it is Nothing it is
                        ' written as 22 spaces.
                        If Not Rfu Is Nothing Then
                            ' With Rfu the running total becomes 286 + 22 = 308, leaving AuditId's
                            ' 8 to reach 316.
                            .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(22), 22)
                        Else
                            ' Space(22) has to keep the same count as PadRight(22) and the width
                            ' argument. If they differed, a null Rfu would reach the converter at
                            ' a different length from an empty one.
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(22), 22)
                        End If
                        ' AuditId is eight characters wide here but only four in the second
                        ' layout. A six-character value is padded to eight here. There it is
                        ' passed unpadded with a width of 4, so the same record does not
                        ' round-trip between layouts.
                        If Not AuditId Is Nothing Then
                            ' AuditId = "ABCDEFG", seven characters, becomes "ABCDEFG " here with
                            ' one blank added. Its eight characters complete the 316 total.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            ' Eight blanks stand for a null AuditId in this layout, against four
                            ' in the second. Changing either count alone changes only that layout.
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Unlike the text fields, AuditDate and AuditTime have no Nothing check.
                        ' They go straight to the converters, which alone decide how an empty or
                        ' default value comes out. This layout uses the HP unsigned-number
                        ' converters; the second layout uses the COMP converters for the same two
                        ' fields.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        ' AuditTime is passed with the same 8 and 0 in both layouts. Only the
                        ' converter changes between them.
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        ' Reaching this line means every conversion succeeded. The padded text
                        ' fields in this layout add up to 316 characters: 2 + 4 + 6 + 60 + 200 + 4
                        ' × 1 + 2 × 2 + 6 + 22 + 8. The audit date and time add whatever width
                        ' their converters produce.
                        Return (sQDBIInt.AsString)
                    End With
                Catch ex As Exception
		    ' MsgBox is modal, so the exception on the next line is raised only after the user
		    ' closes the box. The box shows the class and structure names, the original message
		    ' and the stack trace as one string.
		    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAY_NAME.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Callers always get an ApplicationException, whatever went wrong. The
                    ' original exception is not attached as InnerException, so its type survives
                    ' only as text in the message. A handler further up that catches, for example,
                    ' IndexOutOfRangeException will not see this failure.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAY_NAME.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' This is the second layout, used for every format code other than "QDBI". It
                ' follows the same Nothing-to-spaces rule and the same order of fields. Only Yr,
                ' AuditId, AuditDate and AuditTime differ from the first layout.
                Try
                    ' sHPInt is separate from sQDBIInt. A field added to one layout has to be
                    ' added to this block too, or the two layouts will drift apart.
                    With sHPInt
                        ' This block repeats the first layout's statements one for one but writes
                        ' to sHPInt. When comparing the two, match fields by name, because Yr and
                        ' AuditId differ in width.
                        If Not SeqNo Is Nothing Then
                            ' SeqNo = "7" is passed as "7 " here, exactly as in the first layout.
                            .SeqNo = QSSHPNET.VBStrToHPStr(SeqNo.PadRight(2), 2)
                        Else
                            ' Space(2) is used for the same reason as in the first layout:
                            ' PadRight cannot be called on a null SeqNo.
                            .SeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' The SeqNo rule is the same as in the first layout: two characters, with
                        ' Nothing written as two spaces.
                        If Not Yr Is Nothing Then
                            ' Here Yr is a plain two-character text field that goes through
                            ' VBStrToHPStr, not the year converter. A four-character Yr passes
                            ' PadRight(2) unchanged and reaches the converter at full length, with
                            ' a width of 2.
                            .Yr = QSSHPNET.VBStrToHPStr(Yr.PadRight(2), 2)
                        Else
                            ' A null Yr becomes two spaces here, compared with four spaces passed
                            ' to the year converter in the first layout.
                            .Yr = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Paynam is handled as in the first layout. After SeqNo, Yr and Paynam the
                        ' running total here is 2 + 2 + 6 = 10, two less than the first layout's
                        ' 12 because of Yr.
                        If Not Paynam Is Nothing Then
                            ' Paynam = "ABCDEFG", seven characters, is passed whole with a width
                            ' of 6, because PadRight does not cut it.
                            .Paynam = QSSHPNET.VBStrToHPStr(Paynam.PadRight(6), 6)
                        Else
                            .Paynam = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Ps is read again by index 0 through 9, so the same rule holds: it must
                        ' be set and hold at least 10 elements. The block takes 60 padded
                        ' characters, as in the first layout.
                        If Not Ps(0) Is Nothing Then
                            ' Ps(0) fills Ps_1, taking the running total to 10 + 6 = 16 in this
                            ' layout.
                            .Ps_1 = QSSHPNET.VBStrToHPStr(Ps(0).PadRight(6), 6)
                        Else
                            .Ps_1 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Ps slots are tested one by one, so Ps(1) = Nothing gives six blanks for
                        ' Ps_2 whatever Ps(0) held.
                        If Not Ps(1) Is Nothing Then
                            .Ps_2 = QSSHPNET.VBStrToHPStr(Ps(1).PadRight(6), 6)
                        Else
                            .Ps_2 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' If Ps has only two elements, this test on Ps(2) throws, and this
                        ' layout's own Catch handles it.
                        If Not Ps(2) Is Nothing Then
                            .Ps_3 = QSSHPNET.VBStrToHPStr(Ps(2).PadRight(6), 6)
                        Else
                            .Ps_3 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ps(3) Is Nothing Then
                            .Ps_4 = QSSHPNET.VBStrToHPStr(Ps(3).PadRight(6), 6)
                        Else
                            .Ps_4 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ps(4) Is Nothing Then
                            ' Ps(4) fills Ps_5, which is 30 characters of Ps text and 40 in total.
                            .Ps_5 = QSSHPNET.VBStrToHPStr(Ps(4).PadRight(6), 6)
                        Else
                            .Ps_5 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ps(5) Is Nothing Then
                            .Ps_6 = QSSHPNET.VBStrToHPStr(Ps(5).PadRight(6), 6)
                        Else
                            .Ps_6 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ps(6) Is Nothing Then
                            ' Ps(6) fills Ps_7, and the running total is 10 + 42 = 52.
                            .Ps_7 = QSSHPNET.VBStrToHPStr(Ps(6).PadRight(6), 6)
                        Else
                            .Ps_7 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ps(7) Is Nothing Then
                            .Ps_8 = QSSHPNET.VBStrToHPStr(Ps(7).PadRight(6), 6)
                        Else
                            .Ps_8 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ps(8) Is Nothing Then
                            .Ps_9 = QSSHPNET.VBStrToHPStr(Ps(8).PadRight(6), 6)
                        Else
                            .Ps_9 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ps(9) Is Nothing Then
                            ' Ps(9) fills Ps_10, and after it the running total is 10 + 60 = 70.
                            .Ps_10 = QSSHPNET.VBStrToHPStr(Ps(9).PadRight(6), 6)
                        Else
                            .Ps_10 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Pc is read again by index 0 through 99 into Pc_1 through Pc_100. It must
                        ' hold at least 100 elements, and the block takes 200 padded characters.
                        If Not Pc(0) Is Nothing Then
                            ' Pc(0) fills Pc_1. The running total is 72 in this layout, against 74
                            ' at the same point in the first.
                            .Pc_1 = QSSHPNET.VBStrToHPStr(Pc(0).PadRight(2), 2)
                        Else
                            .Pc_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(1) Is Nothing Then
                            ' Pc(1) = "7" is passed as "7 ", as in the first layout. Both layouts
                            ' build the Pc block with the same converter and widths.
                            .Pc_2 = QSSHPNET.VBStrToHPStr(Pc(1).PadRight(2), 2)
                        Else
                            .Pc_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(2) Is Nothing Then
                            .Pc_3 = QSSHPNET.VBStrToHPStr(Pc(2).PadRight(2), 2)
                        Else
                            .Pc_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(3) Is Nothing Then
                            .Pc_4 = QSSHPNET.VBStrToHPStr(Pc(3).PadRight(2), 2)
                        Else
                            .Pc_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(4) Is Nothing Then
                            .Pc_5 = QSSHPNET.VBStrToHPStr(Pc(4).PadRight(2), 2)
                        Else
                            .Pc_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(5) Is Nothing Then
                            .Pc_6 = QSSHPNET.VBStrToHPStr(Pc(5).PadRight(2), 2)
                        Else
                            .Pc_6 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(6) Is Nothing Then
                            .Pc_7 = QSSHPNET.VBStrToHPStr(Pc(6).PadRight(2), 2)
                        Else
                            .Pc_7 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(7) Is Nothing Then
                            .Pc_8 = QSSHPNET.VBStrToHPStr(Pc(7).PadRight(2), 2)
                        Else
                            .Pc_8 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(8) Is Nothing Then
                            .Pc_9 = QSSHPNET.VBStrToHPStr(Pc(8).PadRight(2), 2)
                        Else
                            .Pc_9 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(9) Is Nothing Then
                            ' Pc(9) fills Pc_10, which is 20 characters of Pc text and 90 in
                            ' total.
                            .Pc_10 = QSSHPNET.VBStrToHPStr(Pc(9).PadRight(2), 2)
                        Else
                            .Pc_10 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(10) Is Nothing Then
                            ' Pc(10) fills Pc_11. Here too the index stays one below the field
                            ' number.
                            .Pc_11 = QSSHPNET.VBStrToHPStr(Pc(10).PadRight(2), 2)
                        Else
                            .Pc_11 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(11) Is Nothing Then
                            .Pc_12 = QSSHPNET.VBStrToHPStr(Pc(11).PadRight(2), 2)
                        Else
                            .Pc_12 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(12) Is Nothing Then
                            .Pc_13 = QSSHPNET.VBStrToHPStr(Pc(12).PadRight(2), 2)
                        Else
                            .Pc_13 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(13) Is Nothing Then
                            .Pc_14 = QSSHPNET.VBStrToHPStr(Pc(13).PadRight(2), 2)
                        Else
                            .Pc_14 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(14) Is Nothing Then
                            .Pc_15 = QSSHPNET.VBStrToHPStr(Pc(14).PadRight(2), 2)
                        Else
                            .Pc_15 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(15) Is Nothing Then
                            .Pc_16 = QSSHPNET.VBStrToHPStr(Pc(15).PadRight(2), 2)
                        Else
                            .Pc_16 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(16) Is Nothing Then
                            .Pc_17 = QSSHPNET.VBStrToHPStr(Pc(16).PadRight(2), 2)
                        Else
                            .Pc_17 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(17) Is Nothing Then
                            .Pc_18 = QSSHPNET.VBStrToHPStr(Pc(17).PadRight(2), 2)
                        Else
                            .Pc_18 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(18) Is Nothing Then
                            .Pc_19 = QSSHPNET.VBStrToHPStr(Pc(18).PadRight(2), 2)
                        Else
                            .Pc_19 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(19) Is Nothing Then
                            ' Pc(19) fills Pc_20, and the running total is 110.
                            .Pc_20 = QSSHPNET.VBStrToHPStr(Pc(19).PadRight(2), 2)
                        Else
                            .Pc_20 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' An array of only 20 elements fails at this test on Pc(20), and control
                        ' passes to this layout's Catch.
                        If Not Pc(20) Is Nothing Then
                            .Pc_21 = QSSHPNET.VBStrToHPStr(Pc(20).PadRight(2), 2)
                        Else
                            .Pc_21 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(21) Is Nothing Then
                            .Pc_22 = QSSHPNET.VBStrToHPStr(Pc(21).PadRight(2), 2)
                        Else
                            .Pc_22 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(22) Is Nothing Then
                            .Pc_23 = QSSHPNET.VBStrToHPStr(Pc(22).PadRight(2), 2)
                        Else
                            .Pc_23 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(23) Is Nothing Then
                            .Pc_24 = QSSHPNET.VBStrToHPStr(Pc(23).PadRight(2), 2)
                        Else
                            .Pc_24 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(24) Is Nothing Then
                            ' Pc(24) fills Pc_25, which is 50 characters of Pc text and 120 in
                            ' total.
                            .Pc_25 = QSSHPNET.VBStrToHPStr(Pc(24).PadRight(2), 2)
                        Else
                            .Pc_25 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(25) Is Nothing Then
                            .Pc_26 = QSSHPNET.VBStrToHPStr(Pc(25).PadRight(2), 2)
                        Else
                            .Pc_26 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(26) Is Nothing Then
                            .Pc_27 = QSSHPNET.VBStrToHPStr(Pc(26).PadRight(2), 2)
                        Else
                            .Pc_27 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(27) Is Nothing Then
                            .Pc_28 = QSSHPNET.VBStrToHPStr(Pc(27).PadRight(2), 2)
                        Else
                            .Pc_28 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(28) Is Nothing Then
                            .Pc_29 = QSSHPNET.VBStrToHPStr(Pc(28).PadRight(2), 2)
                        Else
                            .Pc_29 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(29) Is Nothing Then
                            ' Pc(29) fills Pc_30, and the running total is 130.
                            .Pc_30 = QSSHPNET.VBStrToHPStr(Pc(29).PadRight(2), 2)
                        Else
                            .Pc_30 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(30) Is Nothing Then
                            .Pc_31 = QSSHPNET.VBStrToHPStr(Pc(30).PadRight(2), 2)
                        Else
                            .Pc_31 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(31) Is Nothing Then
                            .Pc_32 = QSSHPNET.VBStrToHPStr(Pc(31).PadRight(2), 2)
                        Else
                            .Pc_32 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(32) Is Nothing Then
                            .Pc_33 = QSSHPNET.VBStrToHPStr(Pc(32).PadRight(2), 2)
                        Else
                            .Pc_33 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(33) Is Nothing Then
                            .Pc_34 = QSSHPNET.VBStrToHPStr(Pc(33).PadRight(2), 2)
                        Else
                            .Pc_34 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(34) Is Nothing Then
                            .Pc_35 = QSSHPNET.VBStrToHPStr(Pc(34).PadRight(2), 2)
                        Else
                            .Pc_35 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(35) Is Nothing Then
                            .Pc_36 = QSSHPNET.VBStrToHPStr(Pc(35).PadRight(2), 2)
                        Else
                            .Pc_36 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(36) Is Nothing Then
                            .Pc_37 = QSSHPNET.VBStrToHPStr(Pc(36).PadRight(2), 2)
                        Else
                            .Pc_37 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(37) Is Nothing Then
                            .Pc_38 = QSSHPNET.VBStrToHPStr(Pc(37).PadRight(2), 2)
                        Else
                            .Pc_38 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(38) Is Nothing Then
                            .Pc_39 = QSSHPNET.VBStrToHPStr(Pc(38).PadRight(2), 2)
                        Else
                            .Pc_39 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(39) Is Nothing Then
                            ' Pc(39) fills Pc_40, which is 80 characters of Pc text and 150 in
                            ' total.
                            .Pc_40 = QSSHPNET.VBStrToHPStr(Pc(39).PadRight(2), 2)
                        Else
                            .Pc_40 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(40) Is Nothing Then
                            .Pc_41 = QSSHPNET.VBStrToHPStr(Pc(40).PadRight(2), 2)
                        Else
                            .Pc_41 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(41) Is Nothing Then
                            .Pc_42 = QSSHPNET.VBStrToHPStr(Pc(41).PadRight(2), 2)
                        Else
                            .Pc_42 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(42) Is Nothing Then
                            .Pc_43 = QSSHPNET.VBStrToHPStr(Pc(42).PadRight(2), 2)
                        Else
                            .Pc_43 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(43) Is Nothing Then
                            .Pc_44 = QSSHPNET.VBStrToHPStr(Pc(43).PadRight(2), 2)
                        Else
                            .Pc_44 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(44) Is Nothing Then
                            .Pc_45 = QSSHPNET.VBStrToHPStr(Pc(44).PadRight(2), 2)
                        Else
                            .Pc_45 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(45) Is Nothing Then
                            .Pc_46 = QSSHPNET.VBStrToHPStr(Pc(45).PadRight(2), 2)
                        Else
                            .Pc_46 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(46) Is Nothing Then
                            .Pc_47 = QSSHPNET.VBStrToHPStr(Pc(46).PadRight(2), 2)
                        Else
                            .Pc_47 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(47) Is Nothing Then
                            .Pc_48 = QSSHPNET.VBStrToHPStr(Pc(47).PadRight(2), 2)
                        Else
                            .Pc_48 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(48) Is Nothing Then
                            .Pc_49 = QSSHPNET.VBStrToHPStr(Pc(48).PadRight(2), 2)
                        Else
                            .Pc_49 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(49) Is Nothing Then
                            ' Pc(49) fills Pc_50, the halfway point: 100 characters of Pc text and
                            ' 170 in total.
                            .Pc_50 = QSSHPNET.VBStrToHPStr(Pc(49).PadRight(2), 2)
                        Else
                            .Pc_50 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' An array of 50 elements gets past Pc(49) and fails at this test on
                        ' Pc(50), so this call returns no string.
                        If Not Pc(50) Is Nothing Then
                            .Pc_51 = QSSHPNET.VBStrToHPStr(Pc(50).PadRight(2), 2)
                        Else
                            .Pc_51 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(51) Is Nothing Then
                            .Pc_52 = QSSHPNET.VBStrToHPStr(Pc(51).PadRight(2), 2)
                        Else
                            .Pc_52 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(52) Is Nothing Then
                            .Pc_53 = QSSHPNET.VBStrToHPStr(Pc(52).PadRight(2), 2)
                        Else
                            .Pc_53 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(53) Is Nothing Then
                            .Pc_54 = QSSHPNET.VBStrToHPStr(Pc(53).PadRight(2), 2)
                        Else
                            .Pc_54 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(54) Is Nothing Then
                            .Pc_55 = QSSHPNET.VBStrToHPStr(Pc(54).PadRight(2), 2)
                        Else
                            .Pc_55 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(55) Is Nothing Then
                            .Pc_56 = QSSHPNET.VBStrToHPStr(Pc(55).PadRight(2), 2)
                        Else
                            .Pc_56 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(56) Is Nothing Then
                            .Pc_57 = QSSHPNET.VBStrToHPStr(Pc(56).PadRight(2), 2)
                        Else
                            .Pc_57 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(57) Is Nothing Then
                            .Pc_58 = QSSHPNET.VBStrToHPStr(Pc(57).PadRight(2), 2)
                        Else
                            .Pc_58 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(58) Is Nothing Then
                            .Pc_59 = QSSHPNET.VBStrToHPStr(Pc(58).PadRight(2), 2)
                        Else
                            .Pc_59 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(59) Is Nothing Then
                            ' Pc(59) fills Pc_60, and the running total is 190.
                            .Pc_60 = QSSHPNET.VBStrToHPStr(Pc(59).PadRight(2), 2)
                        Else
                            .Pc_60 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(60) Is Nothing Then
                            .Pc_61 = QSSHPNET.VBStrToHPStr(Pc(60).PadRight(2), 2)
                        Else
                            .Pc_61 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(61) Is Nothing Then
                            .Pc_62 = QSSHPNET.VBStrToHPStr(Pc(61).PadRight(2), 2)
                        Else
                            .Pc_62 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(62) Is Nothing Then
                            .Pc_63 = QSSHPNET.VBStrToHPStr(Pc(62).PadRight(2), 2)
                        Else
                            .Pc_63 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(63) Is Nothing Then
                            .Pc_64 = QSSHPNET.VBStrToHPStr(Pc(63).PadRight(2), 2)
                        Else
                            .Pc_64 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(64) Is Nothing Then
                            .Pc_65 = QSSHPNET.VBStrToHPStr(Pc(64).PadRight(2), 2)
                        Else
                            .Pc_65 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(65) Is Nothing Then
                            .Pc_66 = QSSHPNET.VBStrToHPStr(Pc(65).PadRight(2), 2)
                        Else
                            .Pc_66 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(66) Is Nothing Then
                            .Pc_67 = QSSHPNET.VBStrToHPStr(Pc(66).PadRight(2), 2)
                        Else
                            .Pc_67 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(67) Is Nothing Then
                            .Pc_68 = QSSHPNET.VBStrToHPStr(Pc(67).PadRight(2), 2)
                        Else
                            .Pc_68 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(68) Is Nothing Then
                            .Pc_69 = QSSHPNET.VBStrToHPStr(Pc(68).PadRight(2), 2)
                        Else
                            .Pc_69 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(69) Is Nothing Then
                            ' Pc(69) fills Pc_70, and the running total is 210.
                            .Pc_70 = QSSHPNET.VBStrToHPStr(Pc(69).PadRight(2), 2)
                        Else
                            .Pc_70 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(70) Is Nothing Then
                            .Pc_71 = QSSHPNET.VBStrToHPStr(Pc(70).PadRight(2), 2)
                        Else
                            .Pc_71 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(71) Is Nothing Then
                            .Pc_72 = QSSHPNET.VBStrToHPStr(Pc(71).PadRight(2), 2)
                        Else
                            .Pc_72 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(72) Is Nothing Then
                            .Pc_73 = QSSHPNET.VBStrToHPStr(Pc(72).PadRight(2), 2)
                        Else
                            .Pc_73 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(73) Is Nothing Then
                            .Pc_74 = QSSHPNET.VBStrToHPStr(Pc(73).PadRight(2), 2)
                        Else
                            .Pc_74 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(74) Is Nothing Then
                            ' Pc(74) fills Pc_75, which is 150 characters of Pc text and 220 in
                            ' total.
                            .Pc_75 = QSSHPNET.VBStrToHPStr(Pc(74).PadRight(2), 2)
                        Else
                            .Pc_75 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(75) Is Nothing Then
                            .Pc_76 = QSSHPNET.VBStrToHPStr(Pc(75).PadRight(2), 2)
                        Else
                            .Pc_76 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(76) Is Nothing Then
                            .Pc_77 = QSSHPNET.VBStrToHPStr(Pc(76).PadRight(2), 2)
                        Else
                            .Pc_77 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(77) Is Nothing Then
                            .Pc_78 = QSSHPNET.VBStrToHPStr(Pc(77).PadRight(2), 2)
                        Else
                            .Pc_78 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(78) Is Nothing Then
                            .Pc_79 = QSSHPNET.VBStrToHPStr(Pc(78).PadRight(2), 2)
                        Else
                            .Pc_79 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(79) Is Nothing Then
                            ' Pc(79) fills Pc_80, and the running total is 230.
                            .Pc_80 = QSSHPNET.VBStrToHPStr(Pc(79).PadRight(2), 2)
                        Else
                            .Pc_80 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(80) Is Nothing Then
                            .Pc_81 = QSSHPNET.VBStrToHPStr(Pc(80).PadRight(2), 2)
                        Else
                            .Pc_81 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(81) Is Nothing Then
                            .Pc_82 = QSSHPNET.VBStrToHPStr(Pc(81).PadRight(2), 2)
                        Else
                            .Pc_82 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(82) Is Nothing Then
                            .Pc_83 = QSSHPNET.VBStrToHPStr(Pc(82).PadRight(2), 2)
                        Else
                            .Pc_83 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(83) Is Nothing Then
                            .Pc_84 = QSSHPNET.VBStrToHPStr(Pc(83).PadRight(2), 2)
                        Else
                            .Pc_84 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(84) Is Nothing Then
                            .Pc_85 = QSSHPNET.VBStrToHPStr(Pc(84).PadRight(2), 2)
                        Else
                            .Pc_85 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(85) Is Nothing Then
                            .Pc_86 = QSSHPNET.VBStrToHPStr(Pc(85).PadRight(2), 2)
                        Else
                            .Pc_86 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(86) Is Nothing Then
                            .Pc_87 = QSSHPNET.VBStrToHPStr(Pc(86).PadRight(2), 2)
                        Else
                            .Pc_87 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(87) Is Nothing Then
                            .Pc_88 = QSSHPNET.VBStrToHPStr(Pc(87).PadRight(2), 2)
                        Else
                            .Pc_88 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(88) Is Nothing Then
                            .Pc_89 = QSSHPNET.VBStrToHPStr(Pc(88).PadRight(2), 2)
                        Else
                            .Pc_89 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(89) Is Nothing Then
                            ' Pc(89) fills Pc_90, and the running total is 250.
                            .Pc_90 = QSSHPNET.VBStrToHPStr(Pc(89).PadRight(2), 2)
                        Else
                            .Pc_90 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(90) Is Nothing Then
                            .Pc_91 = QSSHPNET.VBStrToHPStr(Pc(90).PadRight(2), 2)
                        Else
                            .Pc_91 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(91) Is Nothing Then
                            .Pc_92 = QSSHPNET.VBStrToHPStr(Pc(91).PadRight(2), 2)
                        Else
                            .Pc_92 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(92) Is Nothing Then
                            .Pc_93 = QSSHPNET.VBStrToHPStr(Pc(92).PadRight(2), 2)
                        Else
                            .Pc_93 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(93) Is Nothing Then
                            .Pc_94 = QSSHPNET.VBStrToHPStr(Pc(93).PadRight(2), 2)
                        Else
                            .Pc_94 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(94) Is Nothing Then
                            .Pc_95 = QSSHPNET.VBStrToHPStr(Pc(94).PadRight(2), 2)
                        Else
                            .Pc_95 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(95) Is Nothing Then
                            .Pc_96 = QSSHPNET.VBStrToHPStr(Pc(95).PadRight(2), 2)
                        Else
                            .Pc_96 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(96) Is Nothing Then
                            .Pc_97 = QSSHPNET.VBStrToHPStr(Pc(96).PadRight(2), 2)
                        Else
                            .Pc_97 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(97) Is Nothing Then
                            .Pc_98 = QSSHPNET.VBStrToHPStr(Pc(97).PadRight(2), 2)
                        Else
                            .Pc_98 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Pc(98) Is Nothing Then
                            ' Pc(98) fills Pc_99, for a running total of 268. An array of 99
                            ' elements fails only at the Pc(99) test below.
                            .Pc_99 = QSSHPNET.VBStrToHPStr(Pc(98).PadRight(2), 2)
                        Else
                            .Pc_99 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Pc(99) is the last Pc element this layout reads as well.
                        If Not Pc(99) Is Nothing Then
                            ' Pc(99) fills Pc_100. This closes the Pc block at 200 characters and
                            ' brings the running total to 70 + 200 = 270.
                            .Pc_100 = QSSHPNET.VBStrToHPStr(Pc(99).PadRight(2), 2)
                        Else
                            .Pc_100 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' The four one-character flags keep the same rule as in the first layout:
                        ' Nothing or "" becomes a space, and longer values are passed whole.
                        If Not CancelApd Is Nothing Then
                            ' CancelApd = "Y" is passed unchanged as "Y", and the running total is
                            ' 271.
                            .CancelApd = QSSHPNET.VBStrToHPStr(CancelApd.PadRight(1), 1)
                        Else
                            .CancelApd = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not IgnoreSpecialTax Is Nothing Then
                            ' IgnoreSpecialTax brings the running total to 272.
                            .IgnoreSpecialTax = QSSHPNET.VBStrToHPStr(IgnoreSpecialTax.PadRight(1), 1)
                        Else
                            .IgnoreSpecialTax = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not User1 Is Nothing Then
                            ' User1 brings the running total to 273.
                            .User1 = QSSHPNET.VBStrToHPStr(User1.PadRight(1), 1)
                        Else
                            .User1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PrintLeave Is Nothing Then
                            ' PrintLeave, the last one-character flag, brings the running total to
                            ' 274.
                            .PrintLeave = QSSHPNET.VBStrToHPStr(PrintLeave.PadRight(1), 1)
                        Else
                            .PrintLeave = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not User3 Is Nothing Then
                            ' User3 = "A" is passed as "A ", and the running total is 276.
                            .User3 = QSSHPNET.VBStrToHPStr(User3.PadRight(2), 2)
                        Else
                            .User3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not User4 Is Nothing Then
                            ' User4 brings the running total to 278.
                            .User4 = QSSHPNET.VBStrToHPStr(User4.PadRight(2), 2)
                        Else
                            .User4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PdcRuleSet Is Nothing Then
                            ' PdcRuleSet = "R1" is passed as "R1    ", and the running total
                            ' becomes 284.
                            .PdcRuleSet = QSSHPNET.VBStrToHPStr(PdcRuleSet.PadRight(6), 6)
                        Else
                            .PdcRuleSet = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Rfu Is Nothing Then
                            ' With Rfu the running total is 284 + 22 = 306, leaving AuditId's 4 to
                            ' reach 310.
                            .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(22), 22)
                        Else
                            ' As in the first layout, Space(22) must match the PadRight width and
                            ' the width argument, so a null Rfu and an empty one have the same
                            ' length.
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(22), 22)
                        End If
                        ' AuditId is four characters wide in this layout and eight in the first.
                        ' For example, "AB" is passed as "AB  " here and as "AB      " there.
                        If Not AuditId Is Nothing Then
                            ' AuditId = "ABCDEFG", seven characters, is passed whole here with a
                            ' width of 4, while the first layout pads it to "ABCDEFG " with a
                            ' width of 8.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            ' Four blanks stand for a null AuditId here, against eight in the
                            ' first layout.
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' AuditDate and AuditTime go through the COMP converters here, again with
                        ' no Nothing check. AuditTime keeps the same 8 and 0 as in the first
                        ' layout.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        ' AuditTime is converted after AuditDate. If VBDateToCOMP throws,
                        ' VarToCOMP is not called, and the Catch receives the date converter's
                        ' exception.
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        ' The padded text fields in this layout add up to 310 characters: 2 + 2 +
                        ' 6 + 60 + 200 + 4 × 1 + 2 × 2 + 6 + 22 + 4. That is six fewer than the
                        ' first layout, from the two characters lost on Yr and the four lost on
                        ' AuditId. The audit date and time add whatever width their converters
                        ' produce.
                        Return (sHPInt.AsString)
                    End With
                Catch ex As Exception
		    ' The text is word for word the same as in the first layout's handler. The message
		    ' alone does not show which layout was being built when the failure happened.
		    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAY_NAME.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' As in the first layout, the caller sees only an ApplicationException, and
                    ' the original exception's type is kept only as text inside its message.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAY_NAME.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
	End Function
        End Structure
    End Class
