Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class FASSET

    Partial Public Structure DISTRICT
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds the record text for one of two layouts from this district's fields. The
        ''' format name is trimmed and upper-cased before matching, so " qdbi " selects the QDBI
        ''' layout. Every other value selects the second layout rather than raising an error.
        ''' Both branches fill a member of this instance before reading its AsString, so that
        ''' member keeps the last converted values after the call returns.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' Every path that reaches the Return has assigned Result. A failure in either
            ' branch leaves through the Throw instead, so Result is never returned unset.
            Dim Result As String
            ' Select Case evaluates this expression once. UCase runs before Trim, and that order
            ' does not change the match. In Visual Basic a Nothing string compares equal to an
            ' empty one, so a Nothing or all-space DataFormatString never equals QDBI and takes
            ' the second layout. Trim strips spaces only. A name such as QDBI followed by a tab
            ' keeps the tab and also falls to the second layout.
            Select Case Trim(UCase(DataFormatString))
                ' The comparison is on the whole normalized string. " Qdbi" becomes QDBI and
                ' matches. "QDBI2", "Q DBI" and "QDB" do not match, and each of them builds the
                ' second layout without any error.
                Case "QDBI"
                    ' Nothing in this Try is rolled back. The fields are written top to bottom, so
                    ' when a step throws, sQDBIInt holds new values for every field written before
                    ' it and previous values for every field after it. For example, a failure in
                    ' the AuditTime conversion leaves new No, Name and UDF fields beside an
                    ' AuditTime and AuditId from before. Because Me is the structure instance,
                    ' these writes land in the variable the method was called on. Calling it on a
                    ' copy, such as a value returned by a property, updates only that copy.
                    Try

                        ' The With block writes into Me.sQDBIInt, the member on this instance,
                        ' not into a temporary copy. All the field assignments must come
                        ' before its AsString is read.
                        With Me.sQDBIInt

                            ' Each text field follows the same rule. Nothing becomes an
                            ' all-space value of the field width, and a set value is
                            ' right-padded to that width. Nothing and an empty string
                            ' therefore give the same field content.
                            If Me.No IsNot Nothing Then
                                ' In this layout No is three characters and goes through
                                ' InflateString with a "0" argument. In the second layout it
                                ' is two characters and goes through VBStrToHPStr. Keep the
                                ' two widths apart when changing either branch. PadRight only
                                ' lengthens, so a No longer than three characters reaches
                                ' InflateString at its full length.
                                .No = InflateString(Me.No.PadRight(3), 3, "0", False).ToCharArray
                            Else
                                ' Passing Space(3) keeps the Nothing case on the same path as
                                ' a blank No, so both end up as whatever InflateString makes
                                ' of three spaces.
                                .No = InflateString(Space(3), 3, "0", False).ToCharArray
                            End If
                            ' Name takes the same padding rule as No but always goes through
                            ' VBStrToHPStr. For example, "Main" (4 characters) becomes "Main"
                            ' followed by 26 spaces. PadRight does not cut a 35-character Name, so
                            ' it reaches VBStrToHPStr as 35 characters with a width of 30, and
                            ' what ends up in the field then depends on that function.
                            If Me.Name IsNot Nothing Then
                                ' Name is thirty characters in both layouts.
                                .Name = VBStrToHPStr(Me.Name.PadRight(30), 30).ToCharArray
                            Else
                                ' The conversion result becomes a character array with no length
                                ' check here, so the length of .Name is whatever VBStrToHPStr
                                ' returns for thirty blanks and width 30.
                                .Name = VBStrToHPStr(Space(30), 30).ToCharArray
                            End If
                            ' Array slots 0 to 14 fill fields _1 to _15. Only the element is
                            ' checked for Nothing. If UdfFieldType itself is Nothing or holds
                            ' fewer than fifteen elements, the indexing throws and the Catch
                            ' below reports it. Each type is two characters, so the fifteen
                            ' take 30 characters in all.
                            If Me.UdfFieldType(0) IsNot Nothing Then
                                ' Example: UdfFieldType(0) = "N" is padded to "N" plus one space
                                ' and, after conversion, stored in UdfFieldType_1. A
                                ' three-character value such as "NUM" keeps all three characters
                                ' through PadRight and reaches VBStrToHPStr with a width of 2.
                                .UdfFieldType_1 = VBStrToHPStr(Me.UdfFieldType(0).PadRight(2), 2).ToCharArray
                            Else
                                ' This branch also runs when only this element is Nothing in an
                                ' array that otherwise holds values, so a gap gives a blank field
                                ' rather than an error.
                                .UdfFieldType_1 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' Each index is tested on its own. An array that starts {Nothing,
                            ' "AB", ...} gives a blank UdfFieldType_1 and "AB" in UdfFieldType_2,
                            ' and the Nothing at index 0 does not affect the blocks after it.
                            If Me.UdfFieldType(1) IsNot Nothing Then
                                .UdfFieldType_2 = VBStrToHPStr(Me.UdfFieldType(1).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_2 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(2) IsNot Nothing Then
                                ' The test is on the element, not its content. An element holding
                                ' two spaces counts as set and takes this path. PadRight leaves it
                                ' unchanged because it is already two characters long, so
                                ' VBStrToHPStr gets the same input that the Else branch builds
                                ' with Space(2).
                                .UdfFieldType_3 = VBStrToHPStr(Me.UdfFieldType(2).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_3 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(3) IsNot Nothing Then
                                ' A value that already carries its padding gives the same input as
                                ' one that does not. "A" and "A" with one trailing space both
                                ' become "A " here, so the record cannot tell them apart.
                                .UdfFieldType_4 = VBStrToHPStr(Me.UdfFieldType(3).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_4 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(4) IsNot Nothing Then
                                ' Leading spaces are kept. " A" stays " A", which is different
                                ' input to VBStrToHPStr from "A ", so leading and trailing blanks
                                ' do not give the same field.
                                .UdfFieldType_5 = VBStrToHPStr(Me.UdfFieldType(4).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_5 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(5) IsNot Nothing Then
                                ' Only the format name is normalized; no Trim or UCase is applied
                                ' to any field value. A type given as "n" is passed in lowercase,
                                ' and the result is whatever VBStrToHPStr makes of it.
                                .UdfFieldType_6 = VBStrToHPStr(Me.UdfFieldType(5).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_6 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(6) IsNot Nothing Then
                                .UdfFieldType_7 = VBStrToHPStr(Me.UdfFieldType(6).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_7 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(7) IsNot Nothing Then
                                ' Each block states its width twice, once for PadRight and once
                                ' for VBStrToHPStr. Changing one of the two 2s without the other
                                ' hands VBStrToHPStr a string whose length differs from the width
                                ' it is given.
                                .UdfFieldType_8 = VBStrToHPStr(Me.UdfFieldType(7).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_8 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(8) IsNot Nothing Then
                                .UdfFieldType_9 = VBStrToHPStr(Me.UdfFieldType(8).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_9 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(9) IsNot Nothing Then
                                ' After index 9, ten types have been written, 20 of the 30
                                ' characters in this group.
                                .UdfFieldType_10 = VBStrToHPStr(Me.UdfFieldType(9).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_10 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' With a ten-element UdfFieldType (indexes 0 to 9), this is the first
                            ' read out of range. UdfFieldType_1 to UdfFieldType_10 already hold
                            ' new values. The IndexOutOfRangeException ends the branch before any
                            ' report name, screen name or audit field is written, so those keep
                            ' their previous values.
                            If Me.UdfFieldType(10) IsNot Nothing Then
                                .UdfFieldType_11 = VBStrToHPStr(Me.UdfFieldType(10).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_11 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(11) IsNot Nothing Then
                                .UdfFieldType_12 = VBStrToHPStr(Me.UdfFieldType(11).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_12 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(12) IsNot Nothing Then
                                .UdfFieldType_13 = VBStrToHPStr(Me.UdfFieldType(12).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_13 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(13) IsNot Nothing Then
                                .UdfFieldType_14 = VBStrToHPStr(Me.UdfFieldType(13).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_14 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(14) IsNot Nothing Then
                                ' Index 14 is the last element read. An array with more than
                                ' fifteen elements is accepted, but its elements from index 15 on
                                ' never reach the record.
                                .UdfFieldType_15 = VBStrToHPStr(Me.UdfFieldType(14).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_15 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' Report names are eight characters each, 120 characters for all
                            ' fifteen. The same Nothing, padding and array-length rules apply
                            ' as for the field types.
                            If Me.UdfReportName(0) IsNot Nothing Then
                                ' UdfReportName is indexed independently of UdfFieldType and need
                                ' not have the same length. If UdfReportName itself is Nothing,
                                ' the check just above throws a NullReferenceException after all
                                ' fifteen field types have been written.
                                .UdfReportName_1 = VBStrToHPStr(Me.UdfReportName(0).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_1 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(1) IsNot Nothing Then
                                ' Example: UdfReportName(1) = "SALES" (5 characters) gets three
                                ' trailing spaces to make eight before it is converted into
                                ' UdfReportName_2.
                                .UdfReportName_2 = VBStrToHPStr(Me.UdfReportName(1).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_2 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(2) IsNot Nothing Then
                                .UdfReportName_3 = VBStrToHPStr(Me.UdfReportName(2).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_3 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(3) IsNot Nothing Then
                                .UdfReportName_4 = VBStrToHPStr(Me.UdfReportName(3).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_4 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(4) IsNot Nothing Then
                                ' Report names, like field types, are not checked for content. A
                                ' name made only of spaces counts as set and is padded to eight
                                ' like any other value.
                                .UdfReportName_5 = VBStrToHPStr(Me.UdfReportName(4).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_5 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(5) IsNot Nothing Then
                                .UdfReportName_6 = VBStrToHPStr(Me.UdfReportName(5).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_6 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(6) IsNot Nothing Then
                                .UdfReportName_7 = VBStrToHPStr(Me.UdfReportName(6).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_7 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(7) IsNot Nothing Then
                                .UdfReportName_8 = VBStrToHPStr(Me.UdfReportName(7).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_8 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(8) IsNot Nothing Then
                                .UdfReportName_9 = VBStrToHPStr(Me.UdfReportName(8).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_9 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' With a nine-element UdfReportName, index 9 is the first out of
                            ' range. All fifteen field types and report names _1 to _9 are then
                            ' new. Report names _10 to _15, every screen name and the audit fields
                            ' keep their previous values.
                            If Me.UdfReportName(9) IsNot Nothing Then
                                .UdfReportName_10 = VBStrToHPStr(Me.UdfReportName(9).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_10 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(10) IsNot Nothing Then
                                .UdfReportName_11 = VBStrToHPStr(Me.UdfReportName(10).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_11 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(11) IsNot Nothing Then
                                .UdfReportName_12 = VBStrToHPStr(Me.UdfReportName(11).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_12 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(12) IsNot Nothing Then
                                .UdfReportName_13 = VBStrToHPStr(Me.UdfReportName(12).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_13 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(13) IsNot Nothing Then
                                .UdfReportName_14 = VBStrToHPStr(Me.UdfReportName(13).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_14 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(14) IsNot Nothing Then
                                ' Elements past index 14 of UdfReportName are likewise never read.
                                .UdfReportName_15 = VBStrToHPStr(Me.UdfReportName(14).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_15 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Screen names are twelve characters each, 180 for all fifteen.
                            ' Adding No (3), Name (30), the field types (30) and the report
                            ' names (120), the text fields in this layout pass 363 characters
                            ' before the audit fields.
                            If Me.UdfScreenName(0) IsNot Nothing Then
                                ' Example: UdfScreenName(0) = "Cost center" (11 characters) gets
                                ' one trailing space to reach twelve. A sixteen-character name
                                ' passes PadRight unchanged and reaches VBStrToHPStr with a width
                                ' of 12.
                                .UdfScreenName_1 = VBStrToHPStr(Me.UdfScreenName(0).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_1 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(1) IsNot Nothing Then
                                .UdfScreenName_2 = VBStrToHPStr(Me.UdfScreenName(1).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_2 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(2) IsNot Nothing Then
                                .UdfScreenName_3 = VBStrToHPStr(Me.UdfScreenName(2).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_3 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(3) IsNot Nothing Then
                                ' Screen names are taken as given, keeping their case and any
                                ' leading spaces. PadRight only adds trailing spaces and never
                                ' removes any.
                                .UdfScreenName_4 = VBStrToHPStr(Me.UdfScreenName(3).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_4 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(4) IsNot Nothing Then
                                .UdfScreenName_5 = VBStrToHPStr(Me.UdfScreenName(4).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_5 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(5) IsNot Nothing Then
                                .UdfScreenName_6 = VBStrToHPStr(Me.UdfScreenName(5).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_6 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(6) IsNot Nothing Then
                                .UdfScreenName_7 = VBStrToHPStr(Me.UdfScreenName(6).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_7 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            ' With a seven-element UdfScreenName, this check of index 7 is the
                            ' first out of range. Screen names _1 to _7 are then new, while _8 to
                            ' _15 and the three audit fields are left as before.
                            If Me.UdfScreenName(7) IsNot Nothing Then
                                .UdfScreenName_8 = VBStrToHPStr(Me.UdfScreenName(7).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_8 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(8) IsNot Nothing Then
                                .UdfScreenName_9 = VBStrToHPStr(Me.UdfScreenName(8).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_9 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(9) IsNot Nothing Then
                                .UdfScreenName_10 = VBStrToHPStr(Me.UdfScreenName(9).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_10 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(10) IsNot Nothing Then
                                .UdfScreenName_11 = VBStrToHPStr(Me.UdfScreenName(10).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_11 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(11) IsNot Nothing Then
                                .UdfScreenName_12 = VBStrToHPStr(Me.UdfScreenName(11).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_12 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(12) IsNot Nothing Then
                                .UdfScreenName_13 = VBStrToHPStr(Me.UdfScreenName(12).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_13 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(13) IsNot Nothing Then
                                .UdfScreenName_14 = VBStrToHPStr(Me.UdfScreenName(13).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_14 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(14) IsNot Nothing Then
                                ' Index 14 is the last screen name read, and any further elements
                                ' are ignored.
                                .UdfScreenName_15 = VBStrToHPStr(Me.UdfScreenName(14).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_15 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            ' Only this layout carries the audit date, time and user; the
                            ' second layout writes none of them. These three values are passed
                            ' as they are, with no Nothing check here. How an unset value is
                            ' stored therefore depends on the conversion functions.
                            .AuditDate = VBDateToHPUnsignedNum(Me.AuditDate)
                            ' AuditTime and AuditId use identical arguments, while AuditDate
                            ' has its own converter.
                            .AuditTime = VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                            ' If either audit conversion throws, Result is never assigned and the
                            ' Catch rethrows, so the partly refreshed sQDBIInt is not read during
                            ' this call. It keeps those partial values until a later call
                            ' overwrites them.
                            .AuditId = VarToHPUnsignedNum(Me.AuditId, 8, 0)
                            ' Read only after every field above has been written. Because the
                            ' member lives on this instance, moving this line earlier would
                            ' return values left over from an earlier call.
                            Result = Me.sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message box is modal, so the rethrow waits until the user closes
                        ' it. The new ApplicationException carries the original message and
                        ' stack trace as text only. The original exception is not passed on as
                        ' the inner exception, so callers can inspect only the string.
                        MsgBox("Error in public AsString.  Class>FASSET and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        ' Callers always receive ApplicationException, whatever the original type
                        ' was, so a handler that filters on IndexOutOfRangeException or
                        ' NullReferenceException will not match here. MsgBox runs before the
                        ' Throw, so the box appears even when the caller goes on to handle the
                        ' exception.
                        Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                ' Any format name other than QDBI lands here, including misspelled ones.
                Case Else
                    ' This Try mirrors the QDBI one. It covers every field write and the final
                    ' read, and a failure leaves sHPInt partly refreshed: new before the failing
                    ' step, unchanged after it. This branch never reads or writes sQDBIInt.
                    Try

                        ' Writes into Me.sHPInt on this instance; the QDBI member is left as
                        ' it was.
                        With Me.sHPInt

                            ' Example: No = "7" becomes "7" plus one space here and goes to
                            ' VBStrToHPStr with width 2. The QDBI branch makes it "7" plus two
                            ' spaces and hands it to InflateString with width 3 and "0". A
                            ' three-character No such as "123" fits the QDBI width but is one
                            ' character longer than the width used here.
                            If Me.No IsNot Nothing Then
                                ' This layout holds No in two characters and uses
                                ' VBStrToHPStr, not InflateString, so the same No can come out
                                ' differently in the two layouts.
                                .No = VBStrToHPStr(Me.No.PadRight(2), 2).ToCharArray
                            Else
                                ' Unlike the QDBI branch, a Nothing No here goes through
                                ' VBStrToHPStr rather than InflateString, so different functions
                                ' build the blank value in the two layouts.
                                .No = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' Name is handled exactly as in the QDBI branch, thirty characters
                            ' through VBStrToHPStr, so a given Name gives that function the same
                            ' input in both layouts.
                            If Me.Name IsNot Nothing Then
                                .Name = VBStrToHPStr(Me.Name.PadRight(30), 30).ToCharArray
                            Else
                                .Name = VBStrToHPStr(Space(30), 30).ToCharArray
                            End If
                            ' The UDF blocks below repeat the QDBI branch with the same widths
                            ' (2, 8, 12). They follow the same rules for Nothing elements and
                            ' for short or missing arrays. A width changed in one branch is
                            ' not picked up by the other.
                            If Me.UdfFieldType(0) IsNot Nothing Then
                                ' sHPInt has its own UdfFieldType_1 to UdfFieldType_15, separate
                                ' from those of sQDBIInt. Filling one member never updates the
                                ' other, so a caller that needs both records calls AsString once
                                ' with each format.
                                .UdfFieldType_1 = VBStrToHPStr(Me.UdfFieldType(0).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_1 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' Each element is read once for the test and once more for PadRight,
                            ' both at the same index on Me. When a block's index changes, both
                            ' places must change together.
                            If Me.UdfFieldType(1) IsNot Nothing Then
                                .UdfFieldType_2 = VBStrToHPStr(Me.UdfFieldType(1).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_2 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(2) IsNot Nothing Then
                                .UdfFieldType_3 = VBStrToHPStr(Me.UdfFieldType(2).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_3 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(3) IsNot Nothing Then
                                .UdfFieldType_4 = VBStrToHPStr(Me.UdfFieldType(3).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_4 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(4) IsNot Nothing Then
                                .UdfFieldType_5 = VBStrToHPStr(Me.UdfFieldType(4).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_5 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(5) IsNot Nothing Then
                                .UdfFieldType_6 = VBStrToHPStr(Me.UdfFieldType(5).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_6 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(6) IsNot Nothing Then
                                .UdfFieldType_7 = VBStrToHPStr(Me.UdfFieldType(6).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_7 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(7) IsNot Nothing Then
                                .UdfFieldType_8 = VBStrToHPStr(Me.UdfFieldType(7).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_8 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(8) IsNot Nothing Then
                                .UdfFieldType_9 = VBStrToHPStr(Me.UdfFieldType(8).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_9 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(9) IsNot Nothing Then
                                .UdfFieldType_10 = VBStrToHPStr(Me.UdfFieldType(9).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_10 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' A ten-element UdfFieldType fails here just as in the QDBI branch.
                            ' No, Name and types _1 to _10 of sHPInt are new, the rest are
                            ' unchanged, and the exception goes to the Catch below.
                            If Me.UdfFieldType(10) IsNot Nothing Then
                                .UdfFieldType_11 = VBStrToHPStr(Me.UdfFieldType(10).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_11 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(11) IsNot Nothing Then
                                .UdfFieldType_12 = VBStrToHPStr(Me.UdfFieldType(11).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_12 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(12) IsNot Nothing Then
                                .UdfFieldType_13 = VBStrToHPStr(Me.UdfFieldType(12).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_13 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Me.UdfFieldType(13) IsNot Nothing Then
                                .UdfFieldType_14 = VBStrToHPStr(Me.UdfFieldType(13).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_14 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' As in the other branch, elements past index 14 are ignored.
                            If Me.UdfFieldType(14) IsNot Nothing Then
                                .UdfFieldType_15 = VBStrToHPStr(Me.UdfFieldType(14).PadRight(2), 2).ToCharArray
                            Else
                                .UdfFieldType_15 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' Eight characters per report name, as in the QDBI layout.
                            If Me.UdfReportName(0) IsNot Nothing Then
                                ' Example: UdfReportName(0) = "ASSETS1" (7 characters) gets one
                                ' trailing space and, after conversion, is stored in
                                ' UdfReportName_1 of sHPInt.
                                .UdfReportName_1 = VBStrToHPStr(Me.UdfReportName(0).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_1 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(1) IsNot Nothing Then
                                .UdfReportName_2 = VBStrToHPStr(Me.UdfReportName(1).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_2 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(2) IsNot Nothing Then
                                .UdfReportName_3 = VBStrToHPStr(Me.UdfReportName(2).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_3 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(3) IsNot Nothing Then
                                .UdfReportName_4 = VBStrToHPStr(Me.UdfReportName(3).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_4 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(4) IsNot Nothing Then
                                .UdfReportName_5 = VBStrToHPStr(Me.UdfReportName(4).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_5 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(5) IsNot Nothing Then
                                .UdfReportName_6 = VBStrToHPStr(Me.UdfReportName(5).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_6 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(6) IsNot Nothing Then
                                .UdfReportName_7 = VBStrToHPStr(Me.UdfReportName(6).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_7 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(7) IsNot Nothing Then
                                .UdfReportName_8 = VBStrToHPStr(Me.UdfReportName(7).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_8 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(8) IsNot Nothing Then
                                .UdfReportName_9 = VBStrToHPStr(Me.UdfReportName(8).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_9 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(9) IsNot Nothing Then
                                .UdfReportName_10 = VBStrToHPStr(Me.UdfReportName(9).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_10 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' As in the QDBI branch, a short UdfReportName stops the record at the
                            ' first missing index, and from that point on sHPInt keeps its
                            ' previous values.
                            If Me.UdfReportName(10) IsNot Nothing Then
                                .UdfReportName_11 = VBStrToHPStr(Me.UdfReportName(10).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_11 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(11) IsNot Nothing Then
                                .UdfReportName_12 = VBStrToHPStr(Me.UdfReportName(11).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_12 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(12) IsNot Nothing Then
                                .UdfReportName_13 = VBStrToHPStr(Me.UdfReportName(12).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_13 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(13) IsNot Nothing Then
                                .UdfReportName_14 = VBStrToHPStr(Me.UdfReportName(13).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_14 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Me.UdfReportName(14) IsNot Nothing Then
                                .UdfReportName_15 = VBStrToHPStr(Me.UdfReportName(14).PadRight(8), 8).ToCharArray
                            Else
                                .UdfReportName_15 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Twelve characters per screen name, as in the QDBI layout.
                            If Me.UdfScreenName(0) IsNot Nothing Then
                                ' Example: UdfScreenName(0) = "Area" (4 characters) gets eight
                                ' trailing spaces to make twelve.
                                .UdfScreenName_1 = VBStrToHPStr(Me.UdfScreenName(0).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_1 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(1) IsNot Nothing Then
                                .UdfScreenName_2 = VBStrToHPStr(Me.UdfScreenName(1).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_2 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(2) IsNot Nothing Then
                                .UdfScreenName_3 = VBStrToHPStr(Me.UdfScreenName(2).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_3 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(3) IsNot Nothing Then
                                .UdfScreenName_4 = VBStrToHPStr(Me.UdfScreenName(3).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_4 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            ' In this branch too, a screen name longer than twelve characters
                            ' passes PadRight unchanged, so its full length reaches VBStrToHPStr.
                            If Me.UdfScreenName(4) IsNot Nothing Then
                                .UdfScreenName_5 = VBStrToHPStr(Me.UdfScreenName(4).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_5 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(5) IsNot Nothing Then
                                .UdfScreenName_6 = VBStrToHPStr(Me.UdfScreenName(5).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_6 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(6) IsNot Nothing Then
                                .UdfScreenName_7 = VBStrToHPStr(Me.UdfScreenName(6).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_7 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(7) IsNot Nothing Then
                                .UdfScreenName_8 = VBStrToHPStr(Me.UdfScreenName(7).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_8 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(8) IsNot Nothing Then
                                .UdfScreenName_9 = VBStrToHPStr(Me.UdfScreenName(8).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_9 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(9) IsNot Nothing Then
                                .UdfScreenName_10 = VBStrToHPStr(Me.UdfScreenName(9).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_10 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(10) IsNot Nothing Then
                                .UdfScreenName_11 = VBStrToHPStr(Me.UdfScreenName(10).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_11 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(11) IsNot Nothing Then
                                .UdfScreenName_12 = VBStrToHPStr(Me.UdfScreenName(11).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_12 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(12) IsNot Nothing Then
                                .UdfScreenName_13 = VBStrToHPStr(Me.UdfScreenName(12).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_13 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Me.UdfScreenName(13) IsNot Nothing Then
                                .UdfScreenName_14 = VBStrToHPStr(Me.UdfScreenName(13).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_14 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            ' This is the last screen name. The Result line that follows is the
                            ' only read of sHPInt in this method.
                            If Me.UdfScreenName(14) IsNot Nothing Then
                                .UdfScreenName_15 = VBStrToHPStr(Me.UdfScreenName(14).PadRight(12), 12).ToCharArray
                            Else
                                .UdfScreenName_15 = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            ' No audit fields are set before this read. With No at two
                            ' characters, the text fields here pass 362 characters, one fewer
                            ' than the QDBI branch before its audit fields.
                            Result = Me.sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' Same handling as the QDBI branch: the error is shown to the user,
                        ' then rethrown as an ApplicationException with the original message
                        ' and stack trace in the text. The wording is the same in both
                        ' branches, so it does not say which layout failed.
                        MsgBox("Error in public AsString.  Class>FASSET and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        ' After this Throw the Return below is not reached, so a caller never
                        ' receives a record built from a partly refreshed sHPInt.
                        Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select
            ' Reached only when the chosen branch finished without an exception.
            Return Result
        End Function

    End Structure


End Class
