Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class STRSYS

#Region "FY_CONTROL Definition"
    ''' <summary>
    ''' The fiscal year control table with variablized field sizes.
    '''
    ''' These file layouts/classes/structures must all be changed together.
    ''' </summary>
    Partial Public Structure FY_CONTROL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds the fixed-layout record text for this fiscal-year control row in one of two
        ''' layouts, chosen by the format argument. Each field of the structure is converted and
        ''' written into a layout holder, sQDBIInt or sHPInt, and that holder's own AsString then
        ''' produces the returned string, so the widths passed here must agree with the holder's
        ''' field sizes. Text fields are right-padded to their width, with a missing value replaced
        ''' by spaces, while dates and the timestamp go through numeric converters that differ by
        ''' layout. Any failure is shown in a message box and then rethrown as an
        ''' ApplicationException.
        ''' </summary>
        Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The argument is upper-cased and trimmed before matching, so "qdbi" and " QDBI " both
            ' choose the QDBI layout.
            Select Case Trim(UCase(DataFormatString))
                ' The QDBI layout is wider for several fields than the HP layout below: DiNo 3
                ' against 2, YrNo 4 against 2, and operator ids 8 against 4.
                Case "QDBI" ' QDBI FORMAT
                    Try
                        ' Every assignment in this block writes into the sQDBIInt holder, which is
                        ' then serialized at the Return; a field this branch doesn't assign is
                        ' left with whatever the holder already contained.
                        With sQDBIInt                                                                   '                                                          LENGTH
                            ' Null becomes three spaces and any other value is right-padded to
                            ' three, so "7" reaches InflateString as "7" followed by two spaces,
                            ' along with the width 3, the fill "0" and False. PadRight never
                            ' shortens, so a longer value is passed at its full length.
                            If DiNo IsNot Nothing Then .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False).ToCharArray Else .DiNo = QSSHPNET.InflateString(Strings.Space(3), 3, "0", False).ToCharArray
                            ' In this layout WhNo is written through the unsigned-number converter
                            ' with width 2 and 0 as the last argument, not as text as in the HP
                            ' branch.
                            If WhNo IsNot Nothing Then .WhNo = VarToHPUnsignedNum(WhNo.PadRight(2), 2, 0).ToCharArray Else .WhNo = VarToHPUnsignedNum(Strings.Space(2), 2, 0).ToCharArray
                            ' YrNo is padded to four characters, so "24" reaches VBStrToQDBIYear
                            ' as "24" plus two spaces, together with the pattern "XXXX"; null
                            ' becomes four spaces.
                            If YrNo IsNot Nothing Then .YrNo = VBStrToQDBIYear(YrNo.PadRight(4), "XXXX").ToCharArray Else .YrNo = VBStrToQDBIYear(Strings.Space(4), "XXXX").ToCharArray
                            ' The date fields are passed straight to the converter with no null
                            ' check, unlike the text fields around them.
                            .DateOpen = VBDateToHPUnsignedNum(DateOpen).ToCharArray
                            .DateClosed = VBDateToHPUnsignedNum(DateClosed).ToCharArray
                            ' Status is a two-character text field here and in the HP branch, so
                            ' "A" is written as "A" and a space, and null as two spaces.
                            If Status IsNot Nothing Then .Status = VBStrToHPStr(Status.PadRight(2), 2).ToCharArray Else .Status = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            ' TransType positions 0 through 11 fill TransType_1 through
                            ' TransType_12, so the source must supply all twelve positions; any
                            ' exception raised while reading them goes to the Catch below.
                            If TransType(0) IsNot Nothing Then .TransType_1 = VBStrToHPStr(TransType(0).PadRight(2), 2).ToCharArray Else .TransType_1 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(1) IsNot Nothing Then .TransType_2 = VBStrToHPStr(TransType(1).PadRight(2), 2).ToCharArray Else .TransType_2 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(2) IsNot Nothing Then .TransType_3 = VBStrToHPStr(TransType(2).PadRight(2), 2).ToCharArray Else .TransType_3 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(3) IsNot Nothing Then .TransType_4 = VBStrToHPStr(TransType(3).PadRight(2), 2).ToCharArray Else .TransType_4 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(4) IsNot Nothing Then .TransType_5 = VBStrToHPStr(TransType(4).PadRight(2), 2).ToCharArray Else .TransType_5 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(5) IsNot Nothing Then .TransType_6 = VBStrToHPStr(TransType(5).PadRight(2), 2).ToCharArray Else .TransType_6 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(6) IsNot Nothing Then .TransType_7 = VBStrToHPStr(TransType(6).PadRight(2), 2).ToCharArray Else .TransType_7 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(7) IsNot Nothing Then .TransType_8 = VBStrToHPStr(TransType(7).PadRight(2), 2).ToCharArray Else .TransType_8 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(8) IsNot Nothing Then .TransType_9 = VBStrToHPStr(TransType(8).PadRight(2), 2).ToCharArray Else .TransType_9 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(9) IsNot Nothing Then .TransType_10 = VBStrToHPStr(TransType(9).PadRight(2), 2).ToCharArray Else .TransType_10 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(10) IsNot Nothing Then .TransType_11 = VBStrToHPStr(TransType(10).PadRight(2), 2).ToCharArray Else .TransType_11 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(11) IsNot Nothing Then .TransType_12 = VBStrToHPStr(TransType(11).PadRight(2), 2).ToCharArray Else .TransType_12 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            ' Start dates follow the same zero-based to one-based mapping as
                            ' TransType, with each date converted to the unsigned-number form.
                            .TrStartDate_1 = VBDateToHPUnsignedNum(TrStartDate(0)).ToCharArray 'date 1
                            .TrStartDate_2 = VBDateToHPUnsignedNum(TrStartDate(1)).ToCharArray 'date 2
                            .TrStartDate_3 = VBDateToHPUnsignedNum(TrStartDate(2)).ToCharArray 'date 3
                            .TrStartDate_4 = VBDateToHPUnsignedNum(TrStartDate(3)).ToCharArray 'date 4
                            .TrStartDate_5 = VBDateToHPUnsignedNum(TrStartDate(4)).ToCharArray 'date 5
                            .TrStartDate_6 = VBDateToHPUnsignedNum(TrStartDate(5)).ToCharArray 'date 6
                            .TrStartDate_7 = VBDateToHPUnsignedNum(TrStartDate(6)).ToCharArray 'date 7
                            .TrStartDate_8 = VBDateToHPUnsignedNum(TrStartDate(7)).ToCharArray 'date 8
                            .TrStartDate_9 = VBDateToHPUnsignedNum(TrStartDate(8)).ToCharArray 'date 9
                            .TrStartDate_10 = VBDateToHPUnsignedNum(TrStartDate(9)).ToCharArray 'date 10
                            .TrStartDate_11 = VBDateToHPUnsignedNum(TrStartDate(10)).ToCharArray 'date 11
                            .TrStartDate_12 = VBDateToHPUnsignedNum(TrStartDate(11)).ToCharArray 'date 12
                            ' End dates are converted with the same function and the same index
                            ' mapping as the start dates above.
                            .TrEndDate_1 = VBDateToHPUnsignedNum(TrEndDate(0)).ToCharArray 'date 1
                            .TrEndDate_2 = VBDateToHPUnsignedNum(TrEndDate(1)).ToCharArray 'date 2
                            .TrEndDate_3 = VBDateToHPUnsignedNum(TrEndDate(2)).ToCharArray 'date 3
                            .TrEndDate_4 = VBDateToHPUnsignedNum(TrEndDate(3)).ToCharArray 'date 4
                            .TrEndDate_5 = VBDateToHPUnsignedNum(TrEndDate(4)).ToCharArray 'date 5
                            .TrEndDate_6 = VBDateToHPUnsignedNum(TrEndDate(5)).ToCharArray 'date 6
                            .TrEndDate_7 = VBDateToHPUnsignedNum(TrEndDate(6)).ToCharArray 'date 7
                            .TrEndDate_8 = VBDateToHPUnsignedNum(TrEndDate(7)).ToCharArray 'date 8
                            .TrEndDate_9 = VBDateToHPUnsignedNum(TrEndDate(8)).ToCharArray 'date 9
                            .TrEndDate_10 = VBDateToHPUnsignedNum(TrEndDate(9)).ToCharArray 'date 10
                            .TrEndDate_11 = VBDateToHPUnsignedNum(TrEndDate(10)).ToCharArray 'date 11
                            .TrEndDate_12 = VBDateToHPUnsignedNum(TrEndDate(11)).ToCharArray 'date 12
                            ' The added and changed dates use the same converter as the period
                            ' dates, so both layouts keep every date in one encoding within a
                            ' record.
                            .DateAdded = VBDateToHPUnsignedNum(DateAdded).ToCharArray
                            .DateChged = VBDateToHPUnsignedNum(DateChged).ToCharArray
                            ' Operator ids take eight characters in this layout, so "JS" is
                            ' written as "JS" plus six spaces, and a null id as eight spaces.
                            If OprIdAdd IsNot Nothing Then .OprIdAdd = VBStrToHPStr(OprIdAdd.PadRight(8), 8).ToCharArray Else .OprIdAdd = VBStrToHPStr(Strings.Space(8), 8).ToCharArray
                            If OprIdChg IsNot Nothing Then .OprIdChg = VBStrToHPStr(OprIdChg.PadRight(8), 8).ToCharArray Else .OprIdChg = VBStrToHPStr(Strings.Space(8), 8).ToCharArray
                            ' TimeStamp goes through the unsigned-number converter with width 8
                            ' and 0, and unlike the text fields it has no null branch.
                            .TimeStamp = VarToHPUnsignedNum(TimeStamp, 8, 0).ToCharArray
                            ' The holder renders the final string from the character arrays
                            ' assigned above, so the result's layout is fixed by the holder's own
                            ' field order and sizes.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message box blocks the calling thread until it is dismissed, and
                        ' only then is the exception below raised.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>FY_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        ' The new exception carries the original message and stack trace only as
                        ' text; the original exception is not attached as its inner exception.
                        Throw New System.ApplicationException("Error in public AsString.  Class>STRSYS and structure>FY_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try

                ' Every other argument takes this branch, including an empty string and any
                ' unrecognized name, so a mistyped format silently produces an HP record.
                Case Else ' HP FORMAT
                    Try
                        ' Assignments now go into sHPInt, the HP layout holder, which renders the
                        ' returned string at the end of the branch.
                        With sHPInt                                                                     '                                                           LENGTH
                            ' DiNo has two characters here, where the QDBI layout used three and
                            ' passed it through InflateString instead of plain text conversion.
                            If DiNo IsNot Nothing Then .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray Else .DiNo = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            ' WhNo is written as two characters of text here, not through the
                            ' unsigned-number converter used for QDBI.
                            If WhNo IsNot Nothing Then .WhNo = VBStrToHPStr(WhNo.PadRight(2), 2).ToCharArray Else .WhNo = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            ' YrNo is kept as two characters of text in this layout, so "24" stays
                            ' "24" and a null becomes two spaces, with no year conversion.
                            If YrNo IsNot Nothing Then .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2).ToCharArray Else .YrNo = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            ' HP dates use VBDateToCOMP instead of the unsigned-number converter
                            ' of the QDBI branch.
                            .DateOpen = VBDateToCOMP(DateOpen).ToCharArray
                            .DateClosed = VBDateToCOMP(DateClosed).ToCharArray
                            If Status IsNot Nothing Then .Status = VBStrToHPStr(Status.PadRight(2), 2).ToCharArray Else .Status = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            ' TransType keeps the same two-character text form as in the QDBI
                            ' branch; only the holder that receives it differs.
                            If TransType(0) IsNot Nothing Then .TransType_1 = VBStrToHPStr(TransType(0).PadRight(2), 2).ToCharArray Else .TransType_1 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(1) IsNot Nothing Then .TransType_2 = VBStrToHPStr(TransType(1).PadRight(2), 2).ToCharArray Else .TransType_2 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(2) IsNot Nothing Then .TransType_3 = VBStrToHPStr(TransType(2).PadRight(2), 2).ToCharArray Else .TransType_3 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(3) IsNot Nothing Then .TransType_4 = VBStrToHPStr(TransType(3).PadRight(2), 2).ToCharArray Else .TransType_4 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(4) IsNot Nothing Then .TransType_5 = VBStrToHPStr(TransType(4).PadRight(2), 2).ToCharArray Else .TransType_5 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(5) IsNot Nothing Then .TransType_6 = VBStrToHPStr(TransType(5).PadRight(2), 2).ToCharArray Else .TransType_6 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(6) IsNot Nothing Then .TransType_7 = VBStrToHPStr(TransType(6).PadRight(2), 2).ToCharArray Else .TransType_7 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(7) IsNot Nothing Then .TransType_8 = VBStrToHPStr(TransType(7).PadRight(2), 2).ToCharArray Else .TransType_8 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(8) IsNot Nothing Then .TransType_9 = VBStrToHPStr(TransType(8).PadRight(2), 2).ToCharArray Else .TransType_9 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(9) IsNot Nothing Then .TransType_10 = VBStrToHPStr(TransType(9).PadRight(2), 2).ToCharArray Else .TransType_10 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(10) IsNot Nothing Then .TransType_11 = VBStrToHPStr(TransType(10).PadRight(2), 2).ToCharArray Else .TransType_11 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            If TransType(11) IsNot Nothing Then .TransType_12 = VBStrToHPStr(TransType(11).PadRight(2), 2).ToCharArray Else .TransType_12 = VBStrToHPStr(Strings.Space(2), 2).ToCharArray
                            ' The twelve start dates are mapped from index 0 to suffix 1 exactly
                            ' as in the QDBI branch, only through the COMP converter.
                            .TrStartDate_1 = VBDateToCOMP(TrStartDate(0)).ToCharArray 'date 1
                            .TrStartDate_2 = VBDateToCOMP(TrStartDate(1)).ToCharArray 'date 2
                            .TrStartDate_3 = VBDateToCOMP(TrStartDate(2)).ToCharArray 'date 3
                            .TrStartDate_4 = VBDateToCOMP(TrStartDate(3)).ToCharArray 'date 4
                            .TrStartDate_5 = VBDateToCOMP(TrStartDate(4)).ToCharArray 'date 5
                            .TrStartDate_6 = VBDateToCOMP(TrStartDate(5)).ToCharArray 'date 6
                            .TrStartDate_7 = VBDateToCOMP(TrStartDate(6)).ToCharArray 'date 7
                            .TrStartDate_8 = VBDateToCOMP(TrStartDate(7)).ToCharArray 'date 8
                            .TrStartDate_9 = VBDateToCOMP(TrStartDate(8)).ToCharArray 'date 9
                            .TrStartDate_10 = VBDateToCOMP(TrStartDate(9)).ToCharArray 'date 10
                            .TrStartDate_11 = VBDateToCOMP(TrStartDate(10)).ToCharArray 'date 11
                            .TrStartDate_12 = VBDateToCOMP(TrStartDate(11)).ToCharArray 'date 12
                            ' End dates follow the start-date mapping, index 0 through 11 to
                            ' suffixes 1 through 12.
                            .TrEndDate_1 = VBDateToCOMP(TrEndDate(0)).ToCharArray 'date 1
                            .TrEndDate_2 = VBDateToCOMP(TrEndDate(1)).ToCharArray 'date 2
                            .TrEndDate_3 = VBDateToCOMP(TrEndDate(2)).ToCharArray 'date 3
                            .TrEndDate_4 = VBDateToCOMP(TrEndDate(3)).ToCharArray 'date 4
                            .TrEndDate_5 = VBDateToCOMP(TrEndDate(4)).ToCharArray 'date 5
                            .TrEndDate_6 = VBDateToCOMP(TrEndDate(5)).ToCharArray 'date 6
                            .TrEndDate_7 = VBDateToCOMP(TrEndDate(6)).ToCharArray 'date 7
                            .TrEndDate_8 = VBDateToCOMP(TrEndDate(7)).ToCharArray 'date 8
                            .TrEndDate_9 = VBDateToCOMP(TrEndDate(8)).ToCharArray 'date 9
                            .TrEndDate_10 = VBDateToCOMP(TrEndDate(9)).ToCharArray 'date 10
                            .TrEndDate_11 = VBDateToCOMP(TrEndDate(10)).ToCharArray 'date 11
                            .TrEndDate_12 = VBDateToCOMP(TrEndDate(11)).ToCharArray 'date 12
                            ' The audit dates use the same COMP converter as every other date in
                            ' this branch.
                            .DateAdded = VBDateToCOMP(DateAdded).ToCharArray
                            .DateChged = VBDateToCOMP(DateChged).ToCharArray
                            ' Operator ids take four characters in this layout, so "JS" becomes
                            ' "JS" plus two spaces and a null id becomes four spaces.
                            If OprIdAdd IsNot Nothing Then .OprIdAdd = VBStrToHPStr(OprIdAdd.PadRight(4), 4).ToCharArray Else .OprIdAdd = VBStrToHPStr(Strings.Space(4), 4).ToCharArray
                            If OprIdChg IsNot Nothing Then .OprIdChg = VBStrToHPStr(OprIdChg.PadRight(4), 4).ToCharArray Else .OprIdChg = VBStrToHPStr(Strings.Space(4), 4).ToCharArray
                            ' The timestamp keeps the width 8 and 0 arguments of the QDBI branch
                            ' but goes through the COMP converter.
                            .TimeStamp = VarToCOMP(TimeStamp, 8, 0).ToCharArray
                            ' Rfu is assigned only in this branch: a forty-character text field,
                            ' filled with forty spaces when null.
                            If Rfu IsNot Nothing Then .Rfu = VBStrToHPStr(Rfu.PadRight(40), 40).ToCharArray Else .Rfu = VBStrToHPStr(Strings.Space(40), 40).ToCharArray
                            ' Returns the HP holder's rendering of the fields assigned above.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' Shows the same message text as the QDBI branch, so the text alone does
                        ' not show which layout was being built.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>FY_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        ' The exception is rethrown after the box is closed, so callers still see
                        ' the failure, as an ApplicationException.
                        Throw New System.ApplicationException("Error in public AsString.  Class>STRSYS and structure>FY_CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try

            End Select

        End Function

    End Structure
#End Region

End Class
