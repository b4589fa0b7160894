' Serializes one TEN99_MISC_ADDTL record into a fixed-layout string in one of two layouts, chosen
' by a format name. AsString copies the structure's fields into one of two internal buffers,
' sQDBIInt or sHPInt, converting each field with a QSSHPNET helper, and then returns that buffer's
' own AsString text. Text fields are right-padded with spaces to their width, and unset (Nothing)
' text fields become all blanks, so a record with missing strings still yields a full-width
' record. The two layouts share most widths but encode the tax year, TnmaDiNo and the twenty
' amounts differently. Any failure is shown in a message box and then rethrown as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.GeneralSupport

Partial Public Class GLDSYS


    Partial Public Structure TEN99_MISC_ADDTL
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' returns a string the represents the data in either the qdbi or the hp layout
        ''' </summary>
        ''' <remarks>
        ''' DataFormatString = "QDBI" will trigger a return value of the qdbi byte array converted to a string
        ''' any other string ie "HP" will trigger a return value of the HP byte array converted to a string
        ''' </remarks>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' rstring is assigned only inside the Try blocks, and each Catch rethrows, so the
            ' Return at the end is reached only after rstring holds a buffer's text.
            Dim rstring As String
            ' The format name is trimmed and upper-cased before matching, so " qdbi " selects the
            ' QDBI layout; every other value, including HP, an empty string or a misspelling,
            ' falls to Case Else and gets the HP layout.
            Select Case Trim(UCase(DataFormatString))
                ' After that normalizing, only the exact text QDBI matches; a value such as QDBI2
                ' or Q-DBI goes to the HP branch.
                Case "QDBI"
                    ' One Try covers the whole QDBI build, so a failure in any single field
                    ' conversion aborts the call instead of returning a partly filled record.
                    Try
                        ' The dotted names on the left are fields of the sQDBIInt buffer held by
                        ' this instance; the bare names on the right are this record's own values
                        ' being converted into it.
                        With sQDBIInt
                            ' Only the QDBI layout sends the tax year through the year converter,
                            ' with a 4-character value and the XXXX pattern; the HP branch sends a
                            ' 2-character string. A stored value of 24 is passed here as "24"
                            ' followed by two spaces.
                            If Not TnmaTaxYr Is Nothing Then
                                .TnmaTaxYr = QSSHPNET.VBStrToQDBIYear(TnmaTaxYr.PadRight(4), "XXXX")
                            Else
                                ' A missing year is sent as four blanks so the converter still
                                ' receives a full-width value.
                                .TnmaTaxYr = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            End If

                            ' Only the QDBI layout routes this field through InflateString with
                            ' width 3, fill argument "0" and False; the HP branch stores it as a
                            ' plain 2-character string. A value of 7 is passed here as "7"
                            ' followed by two spaces.
                            If Not TnmaDiNo Is Nothing Then
                                .TnmaDiNo = QSSHPNET.InflateString(TnmaDiNo.PadRight(3), 3, "0", False)
                            Else
                                .TnmaDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If

                            ' PadRight only lengthens: a value shorter than 6 is padded with
                            ' spaces, but a longer one is passed unchanged, and what happens to
                            ' the extra characters depends on VBStrToHPStr and its width argument.
                            ' The same holds for every padded field below.
                            If Not TnmaVeNo Is Nothing Then
                                .TnmaVeNo = QSSHPNET.VBStrToHPStr(TnmaVeNo.PadRight(6), 6)
                            Else
                                .TnmaVeNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If

                            ' Like every text field in this method, a Nothing value is replaced
                            ' with blanks of the field's width instead of being skipped, so later
                            ' fields never shift position.
                            If Not TnmaAuditId Is Nothing Then
                                .TnmaAuditId = QSSHPNET.VBStrToHPStr(TnmaAuditId.PadRight(8), 8)
                            Else
                                .TnmaAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If

                            ' The audit date uses the HP numeric routine even in the QDBI layout,
                            ' so both layouts carry the same date encoding; no Nothing check is
                            ' made because a Date value cannot be Nothing.
                            .TnmaAuditDate = QSSHPNET.VBDateToHPUnsignedNum(TnmaAuditDate)

                            ' The time is converted with arguments 8 and 0, the same in both
                            ' layouts; unlike the text fields there is no Nothing check here, so
                            ' an unset value is handled by VarToHPUnsignedNum.
                            .TnmaAuditTime = QSSHPNET.VarToHPUnsignedNum(TnmaAuditTime, 8, 0)

                            ' TnmaDesc is read at indexes 0 through 19 into the one-based buffer
                            ' fields TnmaDesc_1 through TnmaDesc_20, so the array must have at
                            ' least 20 elements. An unset array or a shorter one throws on access
                            ' here and ends in the Catch below.
                            If Not TnmaDesc(0) Is Nothing Then
                                .TnmaDesc_1 = QSSHPNET.VBStrToHPStr(TnmaDesc(0).PadRight(30), 30)
                            Else
                                .TnmaDesc_1 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            ' Each description slot is 30 characters, so the twenty slots make 600
                            ' characters of description text before conversion. A Nothing element
                            ' becomes 30 blanks, so an empty slot in the middle still keeps its
                            ' place.
                            If Not TnmaDesc(1) Is Nothing Then
                                .TnmaDesc_2 = QSSHPNET.VBStrToHPStr(TnmaDesc(1).PadRight(30), 30)
                            Else
                                .TnmaDesc_2 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(2) Is Nothing Then
                                .TnmaDesc_3 = QSSHPNET.VBStrToHPStr(TnmaDesc(2).PadRight(30), 30)
                            Else
                                .TnmaDesc_3 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(3) Is Nothing Then
                                .TnmaDesc_4 = QSSHPNET.VBStrToHPStr(TnmaDesc(3).PadRight(30), 30)
                            Else
                                .TnmaDesc_4 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(4) Is Nothing Then
                                .TnmaDesc_5 = QSSHPNET.VBStrToHPStr(TnmaDesc(4).PadRight(30), 30)
                            Else
                                .TnmaDesc_5 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(5) Is Nothing Then
                                .TnmaDesc_6 = QSSHPNET.VBStrToHPStr(TnmaDesc(5).PadRight(30), 30)
                            Else
                                .TnmaDesc_6 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(6) Is Nothing Then
                                .TnmaDesc_7 = QSSHPNET.VBStrToHPStr(TnmaDesc(6).PadRight(30), 30)
                            Else
                                .TnmaDesc_7 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(7) Is Nothing Then
                                .TnmaDesc_8 = QSSHPNET.VBStrToHPStr(TnmaDesc(7).PadRight(30), 30)
                            Else
                                .TnmaDesc_8 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(8) Is Nothing Then
                                .TnmaDesc_9 = QSSHPNET.VBStrToHPStr(TnmaDesc(8).PadRight(30), 30)
                            Else
                                .TnmaDesc_9 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(9) Is Nothing Then
                                .TnmaDesc_10 = QSSHPNET.VBStrToHPStr(TnmaDesc(9).PadRight(30), 30)
                            Else
                                .TnmaDesc_10 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            ' Index and field number stay one apart throughout: element 10 fills
                            ' TnmaDesc_11.
                            If Not TnmaDesc(10) Is Nothing Then
                                .TnmaDesc_11 = QSSHPNET.VBStrToHPStr(TnmaDesc(10).PadRight(30), 30)
                            Else
                                .TnmaDesc_11 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(11) Is Nothing Then
                                .TnmaDesc_12 = QSSHPNET.VBStrToHPStr(TnmaDesc(11).PadRight(30), 30)
                            Else
                                .TnmaDesc_12 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(12) Is Nothing Then
                                .TnmaDesc_13 = QSSHPNET.VBStrToHPStr(TnmaDesc(12).PadRight(30), 30)
                            Else
                                .TnmaDesc_13 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(13) Is Nothing Then
                                .TnmaDesc_14 = QSSHPNET.VBStrToHPStr(TnmaDesc(13).PadRight(30), 30)
                            Else
                                .TnmaDesc_14 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(14) Is Nothing Then
                                .TnmaDesc_15 = QSSHPNET.VBStrToHPStr(TnmaDesc(14).PadRight(30), 30)
                            Else
                                .TnmaDesc_15 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(15) Is Nothing Then
                                .TnmaDesc_16 = QSSHPNET.VBStrToHPStr(TnmaDesc(15).PadRight(30), 30)
                            Else
                                .TnmaDesc_16 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(16) Is Nothing Then
                                .TnmaDesc_17 = QSSHPNET.VBStrToHPStr(TnmaDesc(16).PadRight(30), 30)
                            Else
                                .TnmaDesc_17 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(17) Is Nothing Then
                                .TnmaDesc_18 = QSSHPNET.VBStrToHPStr(TnmaDesc(17).PadRight(30), 30)
                            Else
                                .TnmaDesc_18 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(18) Is Nothing Then
                                .TnmaDesc_19 = QSSHPNET.VBStrToHPStr(TnmaDesc(18).PadRight(30), 30)
                            Else
                                .TnmaDesc_19 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            ' TnmaDesc(19) is the highest index read; any elements past it are
                            ' ignored in both layouts.
                            If Not TnmaDesc(19) Is Nothing Then
                                .TnmaDesc_20 = QSSHPNET.VBStrToHPStr(TnmaDesc(19).PadRight(30), 30)
                            Else
                                .TnmaDesc_20 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            ' Amounts use the QDBI signed-number routine with arguments 11 and 2
                            ' for each of the 20 entries, with TnmaAmount(0) feeding TnmaAmount_1.
                            ' As with TnmaDesc, the array needs at least 20 elements or the access
                            ' throws into the Catch.
                            .TnmaAmount_1 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(0), 11, 2)

                            .TnmaAmount_2 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(1), 11, 2)

                            .TnmaAmount_3 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(2), 11, 2)

                            .TnmaAmount_4 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(3), 11, 2)

                            .TnmaAmount_5 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(4), 11, 2)

                            .TnmaAmount_6 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(5), 11, 2)

                            .TnmaAmount_7 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(6), 11, 2)

                            .TnmaAmount_8 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(7), 11, 2)

                            .TnmaAmount_9 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(8), 11, 2)

                            .TnmaAmount_10 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(9), 11, 2)

                            ' The one-apart mapping holds here too: TnmaAmount(10) goes to
                            ' TnmaAmount_11.
                            .TnmaAmount_11 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(10), 11, 2)

                            .TnmaAmount_12 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(11), 11, 2)

                            .TnmaAmount_13 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(12), 11, 2)

                            .TnmaAmount_14 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(13), 11, 2)

                            .TnmaAmount_15 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(14), 11, 2)

                            .TnmaAmount_16 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(15), 11, 2)

                            .TnmaAmount_17 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(16), 11, 2)

                            .TnmaAmount_18 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(17), 11, 2)

                            .TnmaAmount_19 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(18), 11, 2)

                            ' TnmaAmount(19) is the last element read; the HP branch reads the
                            ' same 20 elements with a different converter.
                            .TnmaAmount_20 = QSSHPNET.VarToQDBISignedNum(TnmaAmount(19), 11, 2)

                            ' The trailing text fields have the same widths and converter in both
                            ' layouts: TnmaStateCode 2, Tnma2ndTinNotice 1, TnmaMiscFlagsRfu 19
                            ' and TnmaRfu 256 characters.
                            If Not TnmaStateCode Is Nothing Then
                                .TnmaStateCode = QSSHPNET.VBStrToHPStr(TnmaStateCode.PadRight(2), 2)
                            Else
                                .TnmaStateCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            ' For this one-character field, an empty string and Nothing give the
                            ' same result: a single space.
                            If Not Tnma2ndTinNotice Is Nothing Then
                                .Tnma2ndTinNotice = QSSHPNET.VBStrToHPStr(Tnma2ndTinNotice.PadRight(1), 1)
                            Else
                                .Tnma2ndTinNotice = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not TnmaMiscFlagsRfu Is Nothing Then
                                .TnmaMiscFlagsRfu = QSSHPNET.VBStrToHPStr(TnmaMiscFlagsRfu.PadRight(19), 19)
                            Else
                                .TnmaMiscFlagsRfu = QSSHPNET.VBStrToHPStr(Space(19), 19)
                            End If

                            ' TnmaRfu is the widest field here; when unset it still contributes
                            ' 256 blanks, so the record keeps its full length.
                            If Not TnmaRfu Is Nothing Then
                                .TnmaRfu = QSSHPNET.VBStrToHPStr(TnmaRfu.PadRight(256), 256)
                            Else
                                .TnmaRfu = QSSHPNET.VBStrToHPStr(Space(256), 256)
                            End If

                            ' The result is read from the buffer's own AsString only after every
                            ' field above has been written; reading it earlier would return fields
                            ' not yet refreshed from this record.
                            rstring = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message box shows the exception text and stack trace and must be
                        ' dismissed before the rethrow on the next line runs.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                        ' The new ApplicationException carries the original message and stack
                        ' trace only as text in its message; the original exception object is not
                        ' attached, so callers see the ApplicationException type rather than the
                        ' original one.
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Reached for HP and for every format name that does not normalize to QDBI.
                Case Else
                    ' This Try plays the same role as the one in the QDBI branch: any single
                    ' conversion failure aborts the whole HP record.
                    Try
                        ' Same steps as the QDBI branch but written into sHPInt; apart from the
                        ' tax year, TnmaDiNo and the amounts, every field uses the same width and
                        ' converter.
                        With sHPInt
                            ' In this layout the year is a plain 2-character string. A four-digit
                            ' year such as 2024 is not shortened by PadRight and reaches
                            ' VBStrToHPStr as 4 characters with width 2.
                            If Not TnmaTaxYr Is Nothing Then
                                .TnmaTaxYr = QSSHPNET.VBStrToHPStr(TnmaTaxYr.PadRight(2), 2)
                            Else
                                .TnmaTaxYr = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            ' TnmaDiNo is 2 characters here, against the 3-character InflateString
                            ' form in the QDBI branch; a value of 7 is passed as "7" followed by
                            ' one space.
                            If Not TnmaDiNo Is Nothing Then
                                .TnmaDiNo = QSSHPNET.VBStrToHPStr(TnmaDiNo.PadRight(2), 2)
                            Else
                                .TnmaDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            ' From here to the descriptions, TnmaVeNo (6) and TnmaAuditId (8)
                            ' match the QDBI branch exactly.
                            If Not TnmaVeNo Is Nothing Then
                                .TnmaVeNo = QSSHPNET.VBStrToHPStr(TnmaVeNo.PadRight(6), 6)
                            Else
                                .TnmaVeNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If

                            If Not TnmaAuditId Is Nothing Then
                                .TnmaAuditId = QSSHPNET.VBStrToHPStr(TnmaAuditId.PadRight(8), 8)
                            Else
                                .TnmaAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If

                            ' The date and time conversions are identical to the QDBI branch, so
                            ' an audit stamp encodes the same way in either layout.
                            .TnmaAuditDate = QSSHPNET.VBDateToHPUnsignedNum(TnmaAuditDate)

                            .TnmaAuditTime = QSSHPNET.VarToHPUnsignedNum(TnmaAuditTime, 8, 0)

                            ' The descriptions again map index 0 to TnmaDesc_1 through index 19 to
                            ' TnmaDesc_20, with 30 blanks for any Nothing element.
                            If Not TnmaDesc(0) Is Nothing Then
                                .TnmaDesc_1 = QSSHPNET.VBStrToHPStr(TnmaDesc(0).PadRight(30), 30)
                            Else
                                .TnmaDesc_1 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(1) Is Nothing Then
                                .TnmaDesc_2 = QSSHPNET.VBStrToHPStr(TnmaDesc(1).PadRight(30), 30)
                            Else
                                .TnmaDesc_2 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(2) Is Nothing Then
                                .TnmaDesc_3 = QSSHPNET.VBStrToHPStr(TnmaDesc(2).PadRight(30), 30)
                            Else
                                .TnmaDesc_3 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(3) Is Nothing Then
                                .TnmaDesc_4 = QSSHPNET.VBStrToHPStr(TnmaDesc(3).PadRight(30), 30)
                            Else
                                .TnmaDesc_4 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(4) Is Nothing Then
                                .TnmaDesc_5 = QSSHPNET.VBStrToHPStr(TnmaDesc(4).PadRight(30), 30)
                            Else
                                .TnmaDesc_5 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(5) Is Nothing Then
                                .TnmaDesc_6 = QSSHPNET.VBStrToHPStr(TnmaDesc(5).PadRight(30), 30)
                            Else
                                .TnmaDesc_6 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(6) Is Nothing Then
                                .TnmaDesc_7 = QSSHPNET.VBStrToHPStr(TnmaDesc(6).PadRight(30), 30)
                            Else
                                .TnmaDesc_7 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(7) Is Nothing Then
                                .TnmaDesc_8 = QSSHPNET.VBStrToHPStr(TnmaDesc(7).PadRight(30), 30)
                            Else
                                .TnmaDesc_8 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(8) Is Nothing Then
                                .TnmaDesc_9 = QSSHPNET.VBStrToHPStr(TnmaDesc(8).PadRight(30), 30)
                            Else
                                .TnmaDesc_9 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(9) Is Nothing Then
                                .TnmaDesc_10 = QSSHPNET.VBStrToHPStr(TnmaDesc(9).PadRight(30), 30)
                            Else
                                .TnmaDesc_10 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(10) Is Nothing Then
                                .TnmaDesc_11 = QSSHPNET.VBStrToHPStr(TnmaDesc(10).PadRight(30), 30)
                            Else
                                .TnmaDesc_11 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(11) Is Nothing Then
                                .TnmaDesc_12 = QSSHPNET.VBStrToHPStr(TnmaDesc(11).PadRight(30), 30)
                            Else
                                .TnmaDesc_12 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(12) Is Nothing Then
                                .TnmaDesc_13 = QSSHPNET.VBStrToHPStr(TnmaDesc(12).PadRight(30), 30)
                            Else
                                .TnmaDesc_13 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(13) Is Nothing Then
                                .TnmaDesc_14 = QSSHPNET.VBStrToHPStr(TnmaDesc(13).PadRight(30), 30)
                            Else
                                .TnmaDesc_14 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(14) Is Nothing Then
                                .TnmaDesc_15 = QSSHPNET.VBStrToHPStr(TnmaDesc(14).PadRight(30), 30)
                            Else
                                .TnmaDesc_15 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(15) Is Nothing Then
                                .TnmaDesc_16 = QSSHPNET.VBStrToHPStr(TnmaDesc(15).PadRight(30), 30)
                            Else
                                .TnmaDesc_16 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(16) Is Nothing Then
                                .TnmaDesc_17 = QSSHPNET.VBStrToHPStr(TnmaDesc(16).PadRight(30), 30)
                            Else
                                .TnmaDesc_17 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(17) Is Nothing Then
                                .TnmaDesc_18 = QSSHPNET.VBStrToHPStr(TnmaDesc(17).PadRight(30), 30)
                            Else
                                .TnmaDesc_18 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(18) Is Nothing Then
                                .TnmaDesc_19 = QSSHPNET.VBStrToHPStr(TnmaDesc(18).PadRight(30), 30)
                            Else
                                .TnmaDesc_19 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not TnmaDesc(19) Is Nothing Then
                                .TnmaDesc_20 = QSSHPNET.VBStrToHPStr(TnmaDesc(19).PadRight(30), 30)
                            Else
                                .TnmaDesc_20 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            ' Amounts are the largest difference between the layouts: VarToCOMP3
                            ' is used here in place of VarToQDBISignedNum, with the same 11 and 2
                            ' arguments for all 20 entries.
                            .TnmaAmount_1 = QSSHPNET.VarToCOMP3(TnmaAmount(0), 11, 2)

                            .TnmaAmount_2 = QSSHPNET.VarToCOMP3(TnmaAmount(1), 11, 2)

                            .TnmaAmount_3 = QSSHPNET.VarToCOMP3(TnmaAmount(2), 11, 2)

                            .TnmaAmount_4 = QSSHPNET.VarToCOMP3(TnmaAmount(3), 11, 2)

                            .TnmaAmount_5 = QSSHPNET.VarToCOMP3(TnmaAmount(4), 11, 2)

                            .TnmaAmount_6 = QSSHPNET.VarToCOMP3(TnmaAmount(5), 11, 2)

                            .TnmaAmount_7 = QSSHPNET.VarToCOMP3(TnmaAmount(6), 11, 2)

                            .TnmaAmount_8 = QSSHPNET.VarToCOMP3(TnmaAmount(7), 11, 2)

                            .TnmaAmount_9 = QSSHPNET.VarToCOMP3(TnmaAmount(8), 11, 2)

                            .TnmaAmount_10 = QSSHPNET.VarToCOMP3(TnmaAmount(9), 11, 2)

                            .TnmaAmount_11 = QSSHPNET.VarToCOMP3(TnmaAmount(10), 11, 2)

                            .TnmaAmount_12 = QSSHPNET.VarToCOMP3(TnmaAmount(11), 11, 2)

                            .TnmaAmount_13 = QSSHPNET.VarToCOMP3(TnmaAmount(12), 11, 2)

                            .TnmaAmount_14 = QSSHPNET.VarToCOMP3(TnmaAmount(13), 11, 2)

                            .TnmaAmount_15 = QSSHPNET.VarToCOMP3(TnmaAmount(14), 11, 2)

                            .TnmaAmount_16 = QSSHPNET.VarToCOMP3(TnmaAmount(15), 11, 2)

                            .TnmaAmount_17 = QSSHPNET.VarToCOMP3(TnmaAmount(16), 11, 2)

                            .TnmaAmount_18 = QSSHPNET.VarToCOMP3(TnmaAmount(17), 11, 2)

                            .TnmaAmount_19 = QSSHPNET.VarToCOMP3(TnmaAmount(18), 11, 2)

                            .TnmaAmount_20 = QSSHPNET.VarToCOMP3(TnmaAmount(19), 11, 2)

                            ' TnmaStateCode, Tnma2ndTinNotice, TnmaMiscFlagsRfu and TnmaRfu use
                            ' the same widths and converter as in the QDBI branch.
                            If Not TnmaStateCode Is Nothing Then
                                .TnmaStateCode = QSSHPNET.VBStrToHPStr(TnmaStateCode.PadRight(2), 2)
                            Else
                                .TnmaStateCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            If Not Tnma2ndTinNotice Is Nothing Then
                                .Tnma2ndTinNotice = QSSHPNET.VBStrToHPStr(Tnma2ndTinNotice.PadRight(1), 1)
                            Else
                                .Tnma2ndTinNotice = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not TnmaMiscFlagsRfu Is Nothing Then
                                .TnmaMiscFlagsRfu = QSSHPNET.VBStrToHPStr(TnmaMiscFlagsRfu.PadRight(19), 19)
                            Else
                                .TnmaMiscFlagsRfu = QSSHPNET.VBStrToHPStr(Space(19), 19)
                            End If

                            If Not TnmaRfu Is Nothing Then
                                .TnmaRfu = QSSHPNET.VBStrToHPStr(TnmaRfu.PadRight(256), 256)
                            Else
                                .TnmaRfu = QSSHPNET.VBStrToHPStr(Space(256), 256)
                            End If

                            ' As in the QDBI branch, the text is taken from the buffer only after
                            ' all its fields have been written.
                            rstring = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' The report matches the QDBI branch word for word, so the message does
                        ' not say which layout was being built when the failure occurred.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

            ' Each call fills only one buffer; the buffer for the layout not chosen is left as it
            ' was.
            Return rstring

        End Function
    End Structure    'TEN99_MISC_ADDTL

End Class    'GLDSYS
