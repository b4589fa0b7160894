' Builds a fixed-width text record from the fields of a pay batch definition, in one of two
' layouts chosen by the caller's format string. The value "QDBI" fills the sQDBIInt holding
' structure; every other value fills sHPInt. Either way, each field goes through a conversion
' helper from the imported library with a fixed width or digit count, and the filled holder's own
' AsString gives the result. A Nothing string field becomes spaces of its width, so every text
' slot is still filled. Any failure during the build is shown in a message box and then thrown
' again as an ApplicationException naming this class and structure.
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
    Partial Public Structure M_PAY_BATCH_DEF
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Implements the masterfile retriever contract, so callers that only know the interface
        ''' get this structure's record. Each call writes every slot of the chosen holder (sQDBIInt
        ''' or sHPInt) on this structure before reading it back. The holder therefore reflects the
        ''' latest call, and the result does not depend on anything left in it earlier. The two
        ''' layouts share most widths but differ in a few fields, so a change to one branch does not
        ''' carry over to the other.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Receives the holder's AsString output. It is assigned only at the end of a
            ' successful branch. On any failure the method throws before it reaches the Return.
            Dim buffer As String
            ' Keeps the normalised format name apart from the parameter, so the caller's string is
            ' left as it was passed.
            Dim sTempDataFormatString As String
            ' Makes the layout choice blind to case and to spaces at either end. For example, "
            ' qdbi " becomes "QDBI" and selects the first branch, while "QDB" or "HP" fall through
            ' to the default layout.
            sTempDataFormatString = Trim(UCase(DataFormatString))

            ' Only the exact normalised text "QDBI" is matched. Any other string, including an
            ' empty one, takes the Case Else layout rather than raising an error, so a mistyped
            ' format name silently gives the default record.
            Select Case sTempDataFormatString
                ' QDBI layout. Its text slots are padded with PadRight to their width and passed
                ' to the helper. Its four rate fields use the QDBI signed-number conversion. The
                ' reference district and year use their own helpers and are wider than in the
                ' default layout.
                Case "QDBI"
                    ' Wraps the whole build, so a failure in any single field conversion stops the
                    ' record. No partial buffer is returned.
                    Try

                        'Create new Q Byte hold area
                        With sQDBIInt
                            'Current Class Member Variables are set up as VB Scructure Members
                            If Not PbdRefDist Is Nothing Then
                                ' The district is padded to 3 characters and then passed to
                                ' InflateString with width 3, fill character "0" and False. A
                                ' Nothing value goes through the same call with three spaces.
                                ' PadRight only adds spaces and never shortens, so a value longer
                                ' than 3 reaches the helper unchanged.
                                .PbdRefDist = InflateString(PbdRefDist.PadRight(3), 3, "0", False) 'PIC X(3)
                            Else
                                ' This Nothing branch and every later one feed spaces of exactly
                                ' the slot width, so a missing value takes up the same room as a
                                ' blank one.
                                .PbdRefDist = InflateString(Space(3), 3, "0", False) 'PIC X(3)
                            End If

                            ' The year is handled by a dedicated QDBI year helper instead of the
                            ' plain string helper. It receives a 4-character padded value and the
                            ' pattern "XXXX", matching the PIC X(4) slot.
                            If Not PbdRefYear Is Nothing Then
                                ' For example, "2" becomes "2   " before the helper sees it.
                                ' Trailing spaces are added, not leading zeros.
                                .PbdRefYear = VBStrToQDBIYear(PbdRefYear.PadRight(4), "XXXX") 'PIC X(4)
                            Else
                                ' A missing year is sent as four spaces, so the helper has to
                                ' accept an all-blank year string.
                                .PbdRefYear = VBStrToQDBIYear(Space(4), "XXXX") 'PIC X(4)
                            End If

                            ' From here on, each text field follows the same pattern: pad on the
                            ' right to the slot width, then call VBStrToHPStr with that width. For
                            ' example, PbdCode "AB" becomes "AB  " for the PIC X(4) slot.
                            If Not PbdCode Is Nothing Then
                                .PbdCode = VBStrToHPStr(PbdCode.PadRight(4), 4) 'PIC X(4)
                            Else
                                .PbdCode = VBStrToHPStr(Space(4), 4) 'PIC X(4)
                            End If

                            ' The site code uses the same 4-character width in both layouts.
                            If Not PbdSite Is Nothing Then
                                .PbdSite = VBStrToHPStr(PbdSite.PadRight(4), 4) 'PIC X(4)
                            Else
                                .PbdSite = VBStrToHPStr(Space(4), 4) 'PIC X(4)
                            End If

                            ' The account class slot is 50 characters in this layout but 40 in the
                            ' default one. A value of 41 to 50 characters fits here but is longer
                            ' than the other layout's slot.
                            If Not PbdAcctclass Is Nothing Then
                                .PbdAcctclass = VBStrToHPStr(PbdAcctclass.PadRight(50), 50) 'PIC X(50)
                            Else
                                .PbdAcctclass = VBStrToHPStr(Space(50), 50) 'PIC X(50)
                            End If

                            ' A two-character code, passed and padded the same way in both
                            ' layouts.
                            If Not PbdRateType Is Nothing Then
                                .PbdRateType = VBStrToHPStr(PbdRateType.PadRight(2), 2) 'PIC XX
                            Else
                                .PbdRateType = VBStrToHPStr(Space(2), 2) 'PIC XX
                            End If

                            ' PIC S99999V99 means a signed value with 5 integer digits and 2
                            ' implied decimal digits, which is what the arguments 5 and 2 ask for.
                            ' For example, 123.45 fits as digits 00123 and 45, while values at or
                            ' beyond 100000 in magnitude do not fit the picture. These four rates
                            ' are passed as they are, with no Nothing check, so the helper decides
                            ' how an empty value is written.
                            .PbdRegularRate = VarToQDBISignedNum(PbdRegularRate, 5, 2) 'PIC  S99999V99
                            ' The degree rate uses the same 5.2 signed picture and conversion as
                            ' the regular rate.
                            .PbdDegreeRate = VarToQDBISignedNum(PbdDegreeRate, 5, 2) 'PIC  S99999V99
                            .PbdCertifiedRate = VarToQDBISignedNum(PbdCertifiedRate, 5, 2) 'PIC  S99999V99
                            ' Hours per day share the rate picture, so fractional hours keep two
                            ' decimal places.
                            .PbdHoursDay = VarToQDBISignedNum(PbdHoursDay, 5, 2) 'PIC  S99999V99

                            ' A single-character flag. Nothing becomes one space, and a longer
                            ' value is not trimmed before the helper.
                            If Not PbdAllowOveride Is Nothing Then
                                .PbdAllowOveride = VBStrToHPStr(PbdAllowOveride.PadRight(1), 1) 'PIC X
                            Else
                                .PbdAllowOveride = VBStrToHPStr(Space(1), 1) 'PIC X
                            End If

                            ' Handled like the flag above: a one-character slot that is
                            ' space-filled when missing.
                            If Not PbdRfu Is Nothing Then
                                .PbdRfu = VBStrToHPStr(PbdRfu.PadRight(1), 1) 'PIC X
                            Else
                                .PbdRfu = VBStrToHPStr(Space(1), 1) 'PIC X
                            End If

                            ' Six-character slot, the same in both layouts.
                            If Not PbdStatDedProfile Is Nothing Then
                                .PbdStatDedProfile = VBStrToHPStr(PbdStatDedProfile.PadRight(6), 6) 'PIC X(6)
                            Else
                                .PbdStatDedProfile = VBStrToHPStr(Space(6), 6) 'PIC X(6)
                            End If

                            ' Four-character slot, the same in both layouts.
                            If Not PbdPayType Is Nothing Then
                                .PbdPayType = VBStrToHPStr(PbdPayType.PadRight(4), 4) 'PIC X(4)
                            Else
                                .PbdPayType = VBStrToHPStr(Space(4), 4) 'PIC X(4)
                            End If

                            ' The twenty field-number slots read elements 0 through 19 of
                            ' PbdFieldNo, each as an unsigned two-digit whole number (PIC 99, 2
                            ' digits, 0 decimals). The array must exist and hold at least 20
                            ' elements. Otherwise indexing throws, and the Catch turns that into
                            ' the ApplicationException. No element is checked for Nothing here.
                            .PbdFieldNo_1 = VarToHPUnsignedNum(PbdFieldNo(0), 2, 0) 'PIC 99
                            .PbdFieldNo_2 = VarToHPUnsignedNum(PbdFieldNo(1), 2, 0) 'PIC 99
                            .PbdFieldNo_3 = VarToHPUnsignedNum(PbdFieldNo(2), 2, 0) 'PIC 99
                            .PbdFieldNo_4 = VarToHPUnsignedNum(PbdFieldNo(3), 2, 0) 'PIC 99
                            ' The numbering in the slot names starts at 1, while the array index
                            ' starts at 0. Slot _5 reads element 4.
                            .PbdFieldNo_5 = VarToHPUnsignedNum(PbdFieldNo(4), 2, 0) 'PIC 99
                            .PbdFieldNo_6 = VarToHPUnsignedNum(PbdFieldNo(5), 2, 0) 'PIC 99
                            .PbdFieldNo_7 = VarToHPUnsignedNum(PbdFieldNo(6), 2, 0) 'PIC 99
                            .PbdFieldNo_8 = VarToHPUnsignedNum(PbdFieldNo(7), 2, 0) 'PIC 99
                            .PbdFieldNo_9 = VarToHPUnsignedNum(PbdFieldNo(8), 2, 0) 'PIC 99
                            ' Slot _10 reads element 9. Keep this one-apart offset if slots are
                            ' added or moved.
                            .PbdFieldNo_10 = VarToHPUnsignedNum(PbdFieldNo(9), 2, 0) 'PIC 99
                            .PbdFieldNo_11 = VarToHPUnsignedNum(PbdFieldNo(10), 2, 0) 'PIC 99
                            .PbdFieldNo_12 = VarToHPUnsignedNum(PbdFieldNo(11), 2, 0) 'PIC 99
                            .PbdFieldNo_13 = VarToHPUnsignedNum(PbdFieldNo(12), 2, 0) 'PIC 99
                            .PbdFieldNo_14 = VarToHPUnsignedNum(PbdFieldNo(13), 2, 0) 'PIC 99
                            .PbdFieldNo_15 = VarToHPUnsignedNum(PbdFieldNo(14), 2, 0) 'PIC 99
                            .PbdFieldNo_16 = VarToHPUnsignedNum(PbdFieldNo(15), 2, 0) 'PIC 99
                            .PbdFieldNo_17 = VarToHPUnsignedNum(PbdFieldNo(16), 2, 0) 'PIC 99
                            .PbdFieldNo_18 = VarToHPUnsignedNum(PbdFieldNo(17), 2, 0) 'PIC 99
                            .PbdFieldNo_19 = VarToHPUnsignedNum(PbdFieldNo(18), 2, 0) 'PIC 99
                            ' Last of the twenty, reading element 19. An array of exactly 20
                            ' elements is fully used.
                            .PbdFieldNo_20 = VarToHPUnsignedNum(PbdFieldNo(19), 2, 0) 'PIC 99

                            ' The twenty field-value slots pair with the field numbers above by
                            ' position: element 0 here goes with PbdFieldNo(0). Each slot is 8
                            ' characters, with Nothing elements sent as eight spaces. The Is
                            ' Nothing test is on each element, so the array itself must still
                            ' exist and reach index 19.
                            If Not PbdFieldValue(0) Is Nothing Then
                                .PbdFieldValue_1 = VBStrToHPStr(PbdFieldValue(0).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_1 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(1) Is Nothing Then
                                .PbdFieldValue_2 = VBStrToHPStr(PbdFieldValue(1).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_2 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(2) Is Nothing Then
                                .PbdFieldValue_3 = VBStrToHPStr(PbdFieldValue(2).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_3 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(3) Is Nothing Then
                                .PbdFieldValue_4 = VBStrToHPStr(PbdFieldValue(3).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_4 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            ' Element 4 goes to slot _5, following the same one-apart offset as
                            ' the field numbers.
                            If Not PbdFieldValue(4) Is Nothing Then
                                .PbdFieldValue_5 = VBStrToHPStr(PbdFieldValue(4).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_5 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(5) Is Nothing Then
                                .PbdFieldValue_6 = VBStrToHPStr(PbdFieldValue(5).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_6 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(6) Is Nothing Then
                                .PbdFieldValue_7 = VBStrToHPStr(PbdFieldValue(6).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_7 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(7) Is Nothing Then
                                .PbdFieldValue_8 = VBStrToHPStr(PbdFieldValue(7).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_8 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(8) Is Nothing Then
                                .PbdFieldValue_9 = VBStrToHPStr(PbdFieldValue(8).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_9 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            ' Element 9 goes to slot _10. Widths stay at 8 for all twenty values.
                            If Not PbdFieldValue(9) Is Nothing Then
                                .PbdFieldValue_10 = VBStrToHPStr(PbdFieldValue(9).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_10 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(10) Is Nothing Then
                                .PbdFieldValue_11 = VBStrToHPStr(PbdFieldValue(10).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_11 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(11) Is Nothing Then
                                .PbdFieldValue_12 = VBStrToHPStr(PbdFieldValue(11).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_12 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(12) Is Nothing Then
                                .PbdFieldValue_13 = VBStrToHPStr(PbdFieldValue(12).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_13 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(13) Is Nothing Then
                                .PbdFieldValue_14 = VBStrToHPStr(PbdFieldValue(13).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_14 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            ' Element 14 goes to slot _15.
                            If Not PbdFieldValue(14) Is Nothing Then
                                .PbdFieldValue_15 = VBStrToHPStr(PbdFieldValue(14).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_15 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(15) Is Nothing Then
                                .PbdFieldValue_16 = VBStrToHPStr(PbdFieldValue(15).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_16 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(16) Is Nothing Then
                                .PbdFieldValue_17 = VBStrToHPStr(PbdFieldValue(16).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_17 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(17) Is Nothing Then
                                .PbdFieldValue_18 = VBStrToHPStr(PbdFieldValue(17).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_18 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(18) Is Nothing Then
                                .PbdFieldValue_19 = VBStrToHPStr(PbdFieldValue(18).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_19 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            ' The last value slot reads element 19, so the value and number arrays
                            ' need the same minimum length of 20.
                            If Not PbdFieldValue(19) Is Nothing Then
                                .PbdFieldValue_20 = VBStrToHPStr(PbdFieldValue(19).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_20 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            ' In this layout the audit id is 8 characters. The default layout has
                            ' only 4, so ids longer than 4 fit only here.
                            If Not PbdAuditId Is Nothing Then
                                .PbdAuditId = VBStrToHPStr(PbdAuditId.PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdAuditId = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            ' The audit date goes through a date-to-unsigned-number helper for an
                            ' 8-digit slot. The helper is called with the date alone and receives
                            ' no explicit width.
                            .PbdAuditDate = VBDateToHPUnsignedNum(PbdAuditDate) 'PIC  99999999
                            ' The audit time is written as an 8-digit unsigned whole number.
                            .PbdAuditTime = VarToHPUnsignedNum(PbdAuditTime, 8, 0) 'PIC  99999999

                            ' The holder serialises its slots into the text returned to the
                            ' caller. This line runs only if every conversion above succeeded.
                            buffer = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        'If an exception is thrown during creation, we try to let the caller know details of the problem data
                        MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_PAY_BATCH_DEF" & ".  " & _
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        'Then we rethrow the exception - but we'll know at the offending masterfile element
                        Throw New ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_PAY_BATCH_DEF" & ".  " & _
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Default layout, used for any format string other than "QDBI". Its rates are
                ' packed with VarToCOMP3, and its audit date and time use COMP conversions rather
                ' than unsigned digit text. The district, year, account class and audit id slots
                ' are narrower than in the QDBI branch.
                Case Else
                    ' Same failure handling as the QDBI branch: the whole record fails if any one
                    ' conversion throws.
                    Try

                        'Create new Q Byte hold area
                        With sHPInt
                            'Current Class Member Variables are set up as VB Scructure Members
                            If Not PbdRefDist Is Nothing Then
                                ' The district is only 2 characters in this layout, through the
                                ' plain string helper, not the 3-character InflateString path of
                                ' the QDBI branch.
                                .PbdRefDist = VBStrToHPStr(PbdRefDist.PadRight(2), 2) 'PIC XX
                            Else
                                .PbdRefDist = VBStrToHPStr(Space(2), 2) 'PIC XX
                            End If

                            ' The year is a plain 2-character text slot here, not the 4-character
                            ' year helper. A four-character year padded with PadRight(2) stays
                            ' four characters long when it reaches the helper.
                            If Not PbdRefYear Is Nothing Then
                                .PbdRefYear = VBStrToHPStr(PbdRefYear.PadRight(2), 2) 'PIC XX
                            Else
                                .PbdRefYear = VBStrToHPStr(Space(2), 2) 'PIC XX
                            End If

                            If Not PbdCode Is Nothing Then
                                .PbdCode = VBStrToHPStr(PbdCode.PadRight(4), 4) 'PIC X(4)
                            Else
                                .PbdCode = VBStrToHPStr(Space(4), 4) 'PIC X(4)
                            End If

                            If Not PbdSite Is Nothing Then
                                .PbdSite = VBStrToHPStr(PbdSite.PadRight(4), 4) 'PIC X(4)
                            Else
                                .PbdSite = VBStrToHPStr(Space(4), 4) 'PIC X(4)
                            End If

                            If Not PbdAcctclass Is Nothing Then
                                ' The account class width is 40 here, against 50 in the QDBI
                                ' layout.
                                .PbdAcctclass = VBStrToHPStr(PbdAcctclass.PadRight(40), 40) 'PIC X(40)
                            Else
                                .PbdAcctclass = VBStrToHPStr(Space(40), 40) 'PIC X(40)
                            End If

                            If Not PbdRateType Is Nothing Then
                                .PbdRateType = VBStrToHPStr(PbdRateType.PadRight(2), 2) 'PIC XX
                            Else
                                .PbdRateType = VBStrToHPStr(Space(2), 2) 'PIC XX
                            End If

                            ' Same 5.2 signed picture as the QDBI rates, but packed with
                            ' VarToCOMP3 instead of the QDBI signed-number helper. The digit
                            ' counts 5 and 2 are passed unchanged.
                            .PbdRegularRate = VarToCOMP3(PbdRegularRate, 5, 2) 'PIC  S99999V99
                            .PbdDegreeRate = VarToCOMP3(PbdDegreeRate, 5, 2) 'PIC  S99999V99
                            .PbdCertifiedRate = VarToCOMP3(PbdCertifiedRate, 5, 2) 'PIC  S99999V99
                            ' Hours per day again share the rate conversion and picture.
                            .PbdHoursDay = VarToCOMP3(PbdHoursDay, 5, 2) 'PIC  S99999V99

                            If Not PbdAllowOveride Is Nothing Then
                                .PbdAllowOveride = VBStrToHPStr(PbdAllowOveride.PadRight(1), 1) 'PIC X
                            Else
                                .PbdAllowOveride = VBStrToHPStr(Space(1), 1) 'PIC X
                            End If

                            If Not PbdRfu Is Nothing Then
                                .PbdRfu = VBStrToHPStr(PbdRfu.PadRight(1), 1) 'PIC X
                            Else
                                .PbdRfu = VBStrToHPStr(Space(1), 1) 'PIC X
                            End If

                            ' The statistic deduction profile keeps 6 characters in both layouts.
                            If Not PbdStatDedProfile Is Nothing Then
                                .PbdStatDedProfile = VBStrToHPStr(PbdStatDedProfile.PadRight(6), 6) 'PIC X(6)
                            Else
                                .PbdStatDedProfile = VBStrToHPStr(Space(6), 6) 'PIC X(6)
                            End If

                            If Not PbdPayType Is Nothing Then
                                .PbdPayType = VBStrToHPStr(PbdPayType.PadRight(4), 4) 'PIC X(4)
                            Else
                                .PbdPayType = VBStrToHPStr(Space(4), 4) 'PIC X(4)
                            End If

                            ' Same twenty field-number conversions and the same 20-element minimum
                            ' as the QDBI branch. Both branches use VarToHPUnsignedNum for these
                            ' slots.
                            .PbdFieldNo_1 = VarToHPUnsignedNum(PbdFieldNo(0), 2, 0) 'PIC 99
                            .PbdFieldNo_2 = VarToHPUnsignedNum(PbdFieldNo(1), 2, 0) 'PIC 99
                            .PbdFieldNo_3 = VarToHPUnsignedNum(PbdFieldNo(2), 2, 0) 'PIC 99
                            .PbdFieldNo_4 = VarToHPUnsignedNum(PbdFieldNo(3), 2, 0) 'PIC 99
                            .PbdFieldNo_5 = VarToHPUnsignedNum(PbdFieldNo(4), 2, 0) 'PIC 99
                            .PbdFieldNo_6 = VarToHPUnsignedNum(PbdFieldNo(5), 2, 0) 'PIC 99
                            .PbdFieldNo_7 = VarToHPUnsignedNum(PbdFieldNo(6), 2, 0) 'PIC 99
                            .PbdFieldNo_8 = VarToHPUnsignedNum(PbdFieldNo(7), 2, 0) 'PIC 99
                            .PbdFieldNo_9 = VarToHPUnsignedNum(PbdFieldNo(8), 2, 0) 'PIC 99
                            ' Slot _10 reads element 9, as in the other branch.
                            .PbdFieldNo_10 = VarToHPUnsignedNum(PbdFieldNo(9), 2, 0) 'PIC 99
                            .PbdFieldNo_11 = VarToHPUnsignedNum(PbdFieldNo(10), 2, 0) 'PIC 99
                            .PbdFieldNo_12 = VarToHPUnsignedNum(PbdFieldNo(11), 2, 0) 'PIC 99
                            .PbdFieldNo_13 = VarToHPUnsignedNum(PbdFieldNo(12), 2, 0) 'PIC 99
                            .PbdFieldNo_14 = VarToHPUnsignedNum(PbdFieldNo(13), 2, 0) 'PIC 99
                            .PbdFieldNo_15 = VarToHPUnsignedNum(PbdFieldNo(14), 2, 0) 'PIC 99
                            .PbdFieldNo_16 = VarToHPUnsignedNum(PbdFieldNo(15), 2, 0) 'PIC 99
                            .PbdFieldNo_17 = VarToHPUnsignedNum(PbdFieldNo(16), 2, 0) 'PIC 99
                            .PbdFieldNo_18 = VarToHPUnsignedNum(PbdFieldNo(17), 2, 0) 'PIC 99
                            .PbdFieldNo_19 = VarToHPUnsignedNum(PbdFieldNo(18), 2, 0) 'PIC 99
                            .PbdFieldNo_20 = VarToHPUnsignedNum(PbdFieldNo(19), 2, 0) 'PIC 99

                            ' The field values match the QDBI branch exactly: twenty 8-character
                            ' slots, with Nothing elements sent as spaces.
                            If Not PbdFieldValue(0) Is Nothing Then
                                .PbdFieldValue_1 = VBStrToHPStr(PbdFieldValue(0).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_1 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(1) Is Nothing Then
                                .PbdFieldValue_2 = VBStrToHPStr(PbdFieldValue(1).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_2 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(2) Is Nothing Then
                                .PbdFieldValue_3 = VBStrToHPStr(PbdFieldValue(2).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_3 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(3) Is Nothing Then
                                .PbdFieldValue_4 = VBStrToHPStr(PbdFieldValue(3).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_4 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(4) Is Nothing Then
                                .PbdFieldValue_5 = VBStrToHPStr(PbdFieldValue(4).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_5 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(5) Is Nothing Then
                                .PbdFieldValue_6 = VBStrToHPStr(PbdFieldValue(5).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_6 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(6) Is Nothing Then
                                .PbdFieldValue_7 = VBStrToHPStr(PbdFieldValue(6).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_7 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(7) Is Nothing Then
                                .PbdFieldValue_8 = VBStrToHPStr(PbdFieldValue(7).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_8 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(8) Is Nothing Then
                                .PbdFieldValue_9 = VBStrToHPStr(PbdFieldValue(8).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_9 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(9) Is Nothing Then
                                .PbdFieldValue_10 = VBStrToHPStr(PbdFieldValue(9).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_10 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            ' Element 10 goes to slot _11, keeping the one-apart offset.
                            If Not PbdFieldValue(10) Is Nothing Then
                                .PbdFieldValue_11 = VBStrToHPStr(PbdFieldValue(10).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_11 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(11) Is Nothing Then
                                .PbdFieldValue_12 = VBStrToHPStr(PbdFieldValue(11).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_12 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(12) Is Nothing Then
                                .PbdFieldValue_13 = VBStrToHPStr(PbdFieldValue(12).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_13 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(13) Is Nothing Then
                                .PbdFieldValue_14 = VBStrToHPStr(PbdFieldValue(13).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_14 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(14) Is Nothing Then
                                .PbdFieldValue_15 = VBStrToHPStr(PbdFieldValue(14).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_15 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(15) Is Nothing Then
                                .PbdFieldValue_16 = VBStrToHPStr(PbdFieldValue(15).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_16 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(16) Is Nothing Then
                                .PbdFieldValue_17 = VBStrToHPStr(PbdFieldValue(16).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_17 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(17) Is Nothing Then
                                .PbdFieldValue_18 = VBStrToHPStr(PbdFieldValue(17).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_18 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            If Not PbdFieldValue(18) Is Nothing Then
                                .PbdFieldValue_19 = VBStrToHPStr(PbdFieldValue(18).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_19 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            ' The final value slot needs element 19, so the array must have at
                            ' least 20 entries.
                            If Not PbdFieldValue(19) Is Nothing Then
                                .PbdFieldValue_20 = VBStrToHPStr(PbdFieldValue(19).PadRight(8), 8) 'PIC X(8)
                            Else
                                .PbdFieldValue_20 = VBStrToHPStr(Space(8), 8) 'PIC X(8)
                            End If

                            ' The audit id has 4 characters in this layout, half the QDBI width.
                            If Not PbdAuditId Is Nothing Then
                                .PbdAuditId = VBStrToHPStr(PbdAuditId.PadRight(4), 4) 'PIC X(4)
                            Else
                                .PbdAuditId = VBStrToHPStr(Space(4), 4) 'PIC X(4)
                            End If

                            ' The comment gives PIC S9(8), a signed 8-digit field, written through
                            ' the COMP date helper.
                            .PbdAuditDate = VBDateToCOMP(PbdAuditDate) 'PIC S9(8)
                            ' The time is an 8-digit whole number with 0 decimals, written through
                            ' the COMP helper.
                            .PbdAuditTime = VarToCOMP(PbdAuditTime, 8, 0) 'PIC 9(08)

                            ' This serialisation happens only after every slot of sHPInt has been
                            ' set in this call.
                            buffer = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        'If an exception is thrown during creation, we try to let the caller know details of the problem data
                        MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_PAY_BATCH_DEF" & ".  " & _
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        'Then we rethrow the exception - but we'll know at the offending masterfile element
                        Throw New ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_PAY_BATCH_DEF" & ".  " & _
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            ' Reached only when the selected branch finished without throwing, so buffer always
            ' holds one of the two holders' outputs here.
            Return buffer
        End Function

    End Structure
End Class
