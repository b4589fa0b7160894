' Turns the in-memory values of the M_RCA_GLOBAL record into a single fixed-layout string, in one
' of two target layouts. AsString reads the caller's format name and picks the layout: "QDBI"
' fills sQDBIInt, and any other value fills sHPInt. It then copies every structure member into the
' matching member of that holder, padded or converted to a fixed width, and returns the holder's
' own AsString. Both holders live outside this method, so a call overwrites whatever the previous
' call left in them. Option Strict Off allows the implicit conversions in the numeric and date
' calls.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.ISAM

Partial Public Class RETSYS

#Region " Structure Tokens "

        Partial Public Structure M_RCA_GLOBAL
            Implements TELTANORNetBase.IMasterfileRetriever

            ''' <summary>
            ''' The result depends only on this structure's current members and on DataFormatString.
            ''' Nothing else is read, and the structure's own members are never changed, only the
            ''' selected holder. Null string members are written as blanks rather than raising an
            ''' error. Any other failure, such as a missing or too-short array, surfaces as an
            ''' ApplicationException.
            ''' </summary>
            Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
                ' One handler covers both layouts. A failure on any single member aborts the whole
                ' conversion, so no partially built string is returned.
                Try
                    ' The match ignores case and surrounding spaces. " qdbi " and "QDBI" both take
                    ' the first branch, while "QDB" or "HP" fall to the Else branch. The test is
                    ' an exact match after trimming, so callers cannot request a third layout.
                    If Trim(UCase(DataFormatString)) = "QDBI" Then

                        ' The QDBI branch differs from the other branch in only five members: the
                        ' DiNo width and fill, SubHoursDay, AuditId width, AuditDate and
                        ' AuditTime. Every other member uses the same width in both.
                        With sQDBIInt
                            'start of M_RCA_GLOBAL
                            If MrgDiNo IsNot Nothing Then .MrgDiNo = TELTANORNetBase.QSSHPNET.InflateString(MrgDiNo.PadRight(3), 3, "0", False) Else .MrgDiNo = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            ' Each string member follows one pattern. A non-null value is
                            ' right-padded with spaces to the field width, and a null value
                            ' becomes that many spaces. Both are then handed to VBStrToHPStr with
                            ' the same width. For example, "12" becomes "12  " with width 4.
                            ' PadRight never shortens, so a value longer than 4 reaches the helper
                            ' at its full length.
                            If MrgStrsEmployerNo IsNot Nothing Then .MrgStrsEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsEmployerNo.PadRight(4), 4) Else .MrgStrsEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If MrgPersEmployerNo IsNot Nothing Then .MrgPersEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgPersEmployerNo.PadRight(4), 4) Else .MrgPersEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' The six-wide group of four members is fed the same way. A null in
                            ' any of them yields six blanks instead of an exception.
                            If MrgPersOfficeCode IsNot Nothing Then .MrgPersOfficeCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgPersOfficeCode.PadRight(6), 6) Else .MrgPersOfficeCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If MrgRegPersCc IsNot Nothing Then .MrgRegPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgRegPersCc.PadRight(6), 6) Else .MrgRegPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If MrgModPersCc IsNot Nothing Then .MrgModPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgModPersCc.PadRight(6), 6) Else .MrgModPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If MrgPersCcRfu1 IsNot Nothing Then .MrgPersCcRfu1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgPersCcRfu1.PadRight(6), 6) Else .MrgPersCcRfu1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If MrgPersCcRfu2 IsNot Nothing Then .MrgPersCcRfu2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgPersCcRfu2.PadRight(6), 6) Else .MrgPersCcRfu2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            ' Two-character flag: "Y" is sent as "Y " and Nothing as two spaces.
                            If MrgStrsOvertimeFlag IsNot Nothing Then .MrgStrsOvertimeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsOvertimeFlag.PadRight(2), 2) Else .MrgStrsOvertimeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' One-character fields: PadRight(1) leaves a single character
                            ' unchanged and only turns an empty string into one space.
                            If MrgStripPers IsNot Nothing Then .MrgStripPers = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStripPers.PadRight(1), 1) Else .MrgStripPers = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MrgStripStrs IsNot Nothing Then .MrgStripStrs = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStripStrs.PadRight(1), 1) Else .MrgStripStrs = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' The array members map by position, so element 0 goes to _1, and so
                            ' on up to _6. The null check is on the element, not the array. A
                            ' Nothing array, or one with fewer than six elements, throws and lands
                            ' in the Catch below.
                            If MrgStrsSubAc(0) IsNot Nothing Then .MrgStrsSubAc_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsSubAc(0).PadRight(2), 2) Else .MrgStrsSubAc_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgStrsSubAc(1) IsNot Nothing Then .MrgStrsSubAc_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsSubAc(1).PadRight(2), 2) Else .MrgStrsSubAc_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgStrsSubAc(2) IsNot Nothing Then .MrgStrsSubAc_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsSubAc(2).PadRight(2), 2) Else .MrgStrsSubAc_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgStrsSubAc(3) IsNot Nothing Then .MrgStrsSubAc_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsSubAc(3).PadRight(2), 2) Else .MrgStrsSubAc_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgStrsSubAc(4) IsNot Nothing Then .MrgStrsSubAc_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsSubAc(4).PadRight(2), 2) Else .MrgStrsSubAc_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The highest index read here is 5, so MrgStrsSubAc needs at least six
                            ' elements. Any extra elements are ignored.
                            If MrgStrsSubAc(5) IsNot Nothing Then .MrgStrsSubAc_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsSubAc(5).PadRight(2), 2) Else .MrgStrsSubAc_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The three WSC members share a width of 4 and the same null-to-blank
                            ' rule.
                            If MrgWscMo IsNot Nothing Then .MrgWscMo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgWscMo.PadRight(4), 4) Else .MrgWscMo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If MrgWscDa IsNot Nothing Then .MrgWscDa = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgWscDa.PadRight(4), 4) Else .MrgWscDa = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If MrgWscHr IsNot Nothing Then .MrgWscHr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgWscHr.PadRight(4), 4) Else .MrgWscHr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' The numeric member is not null-checked like the strings. It goes
                            ' straight to VarToQDBISignedNum with 5 and 2 as the size arguments.
                            ' What an empty or non-numeric value produces is left to that helper,
                            ' and any exception it raises is caught below.
                            .MrgSubHoursDay = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MrgSubHoursDay, 5, 2)
                            ' Ten comment-type elements, indexes 0 to 9, feed _1 to _10. The array
                            ' must therefore hold at least ten entries, or the call ends in the
                            ' Catch.
                            If MrgCommentType(0) IsNot Nothing Then .MrgCommentType_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(0).PadRight(2), 2) Else .MrgCommentType_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(1) IsNot Nothing Then .MrgCommentType_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(1).PadRight(2), 2) Else .MrgCommentType_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(2) IsNot Nothing Then .MrgCommentType_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(2).PadRight(2), 2) Else .MrgCommentType_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(3) IsNot Nothing Then .MrgCommentType_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(3).PadRight(2), 2) Else .MrgCommentType_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(4) IsNot Nothing Then .MrgCommentType_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(4).PadRight(2), 2) Else .MrgCommentType_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(5) IsNot Nothing Then .MrgCommentType_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(5).PadRight(2), 2) Else .MrgCommentType_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(6) IsNot Nothing Then .MrgCommentType_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(6).PadRight(2), 2) Else .MrgCommentType_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(7) IsNot Nothing Then .MrgCommentType_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(7).PadRight(2), 2) Else .MrgCommentType_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(8) IsNot Nothing Then .MrgCommentType_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(8).PadRight(2), 2) Else .MrgCommentType_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(9) IsNot Nothing Then .MrgCommentType_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(9).PadRight(2), 2) Else .MrgCommentType_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The comment flags follow the same ten-slot, two-character mapping as
                            ' the comment types. Both arrays need the same minimum length of ten.
                            If MrgCommentFlag(0) IsNot Nothing Then .MrgCommentFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(0).PadRight(2), 2) Else .MrgCommentFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(1) IsNot Nothing Then .MrgCommentFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(1).PadRight(2), 2) Else .MrgCommentFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(2) IsNot Nothing Then .MrgCommentFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(2).PadRight(2), 2) Else .MrgCommentFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(3) IsNot Nothing Then .MrgCommentFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(3).PadRight(2), 2) Else .MrgCommentFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(4) IsNot Nothing Then .MrgCommentFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(4).PadRight(2), 2) Else .MrgCommentFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(5) IsNot Nothing Then .MrgCommentFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(5).PadRight(2), 2) Else .MrgCommentFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(6) IsNot Nothing Then .MrgCommentFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(6).PadRight(2), 2) Else .MrgCommentFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(7) IsNot Nothing Then .MrgCommentFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(7).PadRight(2), 2) Else .MrgCommentFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(8) IsNot Nothing Then .MrgCommentFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(8).PadRight(2), 2) Else .MrgCommentFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(9) IsNot Nothing Then .MrgCommentFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(9).PadRight(2), 2) Else .MrgCommentFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The employer id is the widest identifier at 10 characters. It is
                            ' blank when null.
                            If MrgPersEmployerId IsNot Nothing Then .MrgPersEmployerId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgPersEmployerId.PadRight(10), 10) Else .MrgPersEmployerId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(10), 10)
                            ' The 26-character member is padded and converted like the others. A
                            ' null value yields 26 spaces.
                            If MrgRfu IsNot Nothing Then .MrgRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgRfu.PadRight(26), 26) Else .MrgRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(26), 26)
                            ' In this layout the audit id is 8 characters wide. The other layout
                            ' uses 4, so the same value can be cut differently depending on the
                            ' format requested.
                            If MrgAuditId IsNot Nothing Then .MrgAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgAuditId.PadRight(8), 8) Else .MrgAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' The date goes through VBDateToHPUnsignedNum without a null check.
                            ' How an unset date is encoded is decided by that helper.
                            .MrgAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MrgAuditDate)
                            ' The time uses VarToHPUnsignedNum with 8 and 0 as size arguments.
                            ' These are the same arguments the other branch passes to VarToCOMP.
                            .MrgAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(MrgAuditTime, 8, 0)
                            ' Returning from inside the With ends the method here. The text comes
                            ' from the holder's AsString, so the layout and field order of the
                            ' output are set by that holder, not by the order of assignments
                            ' above.
                            Return .AsString
                        End With

                    Else

                        ' The Else branch handles every format name other than QDBI. The DiNo
                        ' member (just below) is two characters through VBStrToHPStr rather than
                        ' three through InflateString with a "0" fill.
                        With sHPInt
                            'start of M_RCA_GLOBAL
                            If MrgDiNo IsNot Nothing Then .MrgDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgDiNo.PadRight(2), 2) Else .MrgDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' From here the string members repeat the QDBI branch with identical
                            ' widths. A width change made in one branch must be mirrored in the
                            ' other to keep the two layouts aligned.
                            If MrgStrsEmployerNo IsNot Nothing Then .MrgStrsEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsEmployerNo.PadRight(4), 4) Else .MrgStrsEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If MrgPersEmployerNo IsNot Nothing Then .MrgPersEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgPersEmployerNo.PadRight(4), 4) Else .MrgPersEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If MrgPersOfficeCode IsNot Nothing Then .MrgPersOfficeCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgPersOfficeCode.PadRight(6), 6) Else .MrgPersOfficeCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If MrgRegPersCc IsNot Nothing Then .MrgRegPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgRegPersCc.PadRight(6), 6) Else .MrgRegPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If MrgModPersCc IsNot Nothing Then .MrgModPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgModPersCc.PadRight(6), 6) Else .MrgModPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If MrgPersCcRfu1 IsNot Nothing Then .MrgPersCcRfu1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgPersCcRfu1.PadRight(6), 6) Else .MrgPersCcRfu1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If MrgPersCcRfu2 IsNot Nothing Then .MrgPersCcRfu2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgPersCcRfu2.PadRight(6), 6) Else .MrgPersCcRfu2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If MrgStrsOvertimeFlag IsNot Nothing Then .MrgStrsOvertimeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsOvertimeFlag.PadRight(2), 2) Else .MrgStrsOvertimeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgStripPers IsNot Nothing Then .MrgStripPers = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStripPers.PadRight(1), 1) Else .MrgStripPers = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MrgStripStrs IsNot Nothing Then .MrgStripStrs = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStripStrs.PadRight(1), 1) Else .MrgStripStrs = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' The same six-element minimum on MrgStrsSubAc applies in this branch.
                            If MrgStrsSubAc(0) IsNot Nothing Then .MrgStrsSubAc_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsSubAc(0).PadRight(2), 2) Else .MrgStrsSubAc_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgStrsSubAc(1) IsNot Nothing Then .MrgStrsSubAc_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsSubAc(1).PadRight(2), 2) Else .MrgStrsSubAc_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgStrsSubAc(2) IsNot Nothing Then .MrgStrsSubAc_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsSubAc(2).PadRight(2), 2) Else .MrgStrsSubAc_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgStrsSubAc(3) IsNot Nothing Then .MrgStrsSubAc_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsSubAc(3).PadRight(2), 2) Else .MrgStrsSubAc_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgStrsSubAc(4) IsNot Nothing Then .MrgStrsSubAc_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsSubAc(4).PadRight(2), 2) Else .MrgStrsSubAc_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgStrsSubAc(5) IsNot Nothing Then .MrgStrsSubAc_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgStrsSubAc(5).PadRight(2), 2) Else .MrgStrsSubAc_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgWscMo IsNot Nothing Then .MrgWscMo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgWscMo.PadRight(4), 4) Else .MrgWscMo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If MrgWscDa IsNot Nothing Then .MrgWscDa = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgWscDa.PadRight(4), 4) Else .MrgWscDa = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If MrgWscHr IsNot Nothing Then .MrgWscHr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgWscHr.PadRight(4), 4) Else .MrgWscHr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' The same 5 and 2 arguments as the QDBI branch, but passed to
                            ' VarToCOMP3, so the number is encoded differently in this layout.
                            .MrgSubHoursDay = TELTANORNetBase.QSSHPNET.VarToCOMP3(MrgSubHoursDay, 5, 2)
                            ' The ten comment-type slots map index to suffix exactly as in the
                            ' first branch.
                            If MrgCommentType(0) IsNot Nothing Then .MrgCommentType_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(0).PadRight(2), 2) Else .MrgCommentType_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(1) IsNot Nothing Then .MrgCommentType_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(1).PadRight(2), 2) Else .MrgCommentType_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(2) IsNot Nothing Then .MrgCommentType_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(2).PadRight(2), 2) Else .MrgCommentType_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(3) IsNot Nothing Then .MrgCommentType_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(3).PadRight(2), 2) Else .MrgCommentType_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(4) IsNot Nothing Then .MrgCommentType_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(4).PadRight(2), 2) Else .MrgCommentType_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(5) IsNot Nothing Then .MrgCommentType_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(5).PadRight(2), 2) Else .MrgCommentType_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(6) IsNot Nothing Then .MrgCommentType_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(6).PadRight(2), 2) Else .MrgCommentType_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(7) IsNot Nothing Then .MrgCommentType_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(7).PadRight(2), 2) Else .MrgCommentType_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(8) IsNot Nothing Then .MrgCommentType_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(8).PadRight(2), 2) Else .MrgCommentType_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentType(9) IsNot Nothing Then .MrgCommentType_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentType(9).PadRight(2), 2) Else .MrgCommentType_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(0) IsNot Nothing Then .MrgCommentFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(0).PadRight(2), 2) Else .MrgCommentFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(1) IsNot Nothing Then .MrgCommentFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(1).PadRight(2), 2) Else .MrgCommentFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(2) IsNot Nothing Then .MrgCommentFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(2).PadRight(2), 2) Else .MrgCommentFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(3) IsNot Nothing Then .MrgCommentFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(3).PadRight(2), 2) Else .MrgCommentFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(4) IsNot Nothing Then .MrgCommentFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(4).PadRight(2), 2) Else .MrgCommentFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(5) IsNot Nothing Then .MrgCommentFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(5).PadRight(2), 2) Else .MrgCommentFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(6) IsNot Nothing Then .MrgCommentFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(6).PadRight(2), 2) Else .MrgCommentFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(7) IsNot Nothing Then .MrgCommentFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(7).PadRight(2), 2) Else .MrgCommentFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(8) IsNot Nothing Then .MrgCommentFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(8).PadRight(2), 2) Else .MrgCommentFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgCommentFlag(9) IsNot Nothing Then .MrgCommentFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgCommentFlag(9).PadRight(2), 2) Else .MrgCommentFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MrgPersEmployerId IsNot Nothing Then .MrgPersEmployerId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgPersEmployerId.PadRight(10), 10) Else .MrgPersEmployerId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(10), 10)
                            If MrgRfu IsNot Nothing Then .MrgRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgRfu.PadRight(26), 26) Else .MrgRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(26), 26)
                            ' Only four characters are reserved for the audit id here. "ABCDEFGH"
                            ' is padded to itself and handed over with width 4, while the QDBI
                            ' branch passes it with width 8.
                            If MrgAuditId IsNot Nothing Then .MrgAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrgAuditId.PadRight(4), 4) Else .MrgAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' Same unchecked date member as the QDBI branch, encoded by
                            ' VBDateToCOMP instead.
                            .MrgAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MrgAuditDate)
                            ' VarToCOMP receives the same 8 and 0 as VarToHPUnsignedNum in the
                            ' other branch.
                            .MrgAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(MrgAuditTime, 8, 0)
                            ' The result comes from sHPInt's AsString. That holder stays filled
                            ' with these values until the next call.
                            Return .AsString
                        End With
                    End If
                Catch ex As Exception
                    ' A modal message box is shown before the exception is raised. The caller's
                    ' thread waits for the user to dismiss it, and the text includes both the
                    ' message and the stack trace of the original exception.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception carries the original message and stack trace only as text
                    ' inside its own message. The original is not attached as InnerException, so
                    ' callers must read this string to see where the conversion failed.
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

#End Region

    End Class
