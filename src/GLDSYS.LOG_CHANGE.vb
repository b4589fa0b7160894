' Builds a fixed-width text record from one change-log entry. LOG_CHANGE holds the entry as plain
' strings, two dates and an integer, and AsString copies each value into one of two record
' layouts: sQDBIInt when the format string is "QDBI", or sHPInt for any other format string. It
' then returns that layout's own AsString text. Each string member is right-padded to its column
' width, and Nothing is replaced by blanks of the same width, so a partly filled entry still
' yields a complete record. The two layouts share most widths but differ in the division, year and
' audit-id columns.
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Partial Public Class GLDSYS
    Partial Public Structure LOG_CHANGE
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' The String members may be left as Nothing. AsString never dereferences a null member; it
        ''' substitutes spaces of the target width, so an unset field becomes a blank column rather
        ''' than an error.
        ''' </summary>
        Public LgchDiNo As String 'The division
        Public LgchYrNo As String 'Fiscal year
        Public LgchLogType As String 'Log type
        Public LgchLogValue As String 'The value being logs
        Public LgchLogNo As String 'Change log number
        Public LgchLogSeqNo As String 'Sequence number
        Public LgchFieldName As String 'The name of the field on the file
        Public LgchFromVal As String 'Field value before the change
        Public LgchToVal As String 'Field value after the change
        Public LgchMiscFlag1 As String 'Miscellaneous flag
        Public LgchMiscFlag2 As String 'Miscellaneous flag
        Public LgchMiscFlag3 As String 'Miscellaneous flag
        Public LgchMiscFlag4 As String 'Miscellaneous flag
        Public LgchMiscFlag5 As String 'Miscellaneous flag
        Public LgchMiscFlag6 As String 'Miscellaneous flag
        Public LgchMiscFlag7 As String 'Miscellaneous flag
        Public LgchMiscFlag8 As String 'Miscellaneous flag
        Public LgchMiscFlag9 As String 'Miscellaneous flag
        Public LgchMiscFlag10 As String 'Miscellaneous flag
        ''' <summary>
        ''' Date members are value types and get no null check. An unset date keeps the Date default
        ''' and is passed to VBDateToHPUnsignedNum as it is.
        ''' </summary>
        Public LgchMiscDate As Date 'Miscellaneous date
        Public LgchComment As String 'Log comment
        Public LgchAuditId As String 'Id of update operator
        Public LgchAuditDate As Date 'Date updated
        ''' <summary>
        ''' Held as an Integer and converted in both layouts with the arguments 8 and 0.
        ''' </summary>
        Public LgchAuditTime As Integer 'Time updated
        ''' <summary>
        ''' Fills every LOG_CHANGE member into the chosen layout before asking that layout for its
        ''' string. Each call overwrites those columns, so the result reflects only the current
        ''' member values.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and upper-casing make the match case-insensitive and tolerant of
            ' surrounding spaces, so " qdbi " selects the same branch as "QDBI".
            Dim lstrformat As String = Trim(UCase(DataFormatString))
            Select Case lstrformat
                ' In the QDBI layout, the division and year are not plain text columns: they go
                ' through InflateString and VBStrToQDBIYear. The audit id is 8 wide here.
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' The division is padded to 3 characters before InflateString is
                            ' called with width 3 and "0". For example, "7" becomes "7  " before
                            ' that call. PadRight only lengthens, so a value longer than 3
                            ' characters reaches InflateString unchanged.
                            If LgchDiNo IsNot Nothing Then
                                .LgchDiNo = InflateString(LgchDiNo.PadRight(3), 3, "0", False)
                            Else
                                .LgchDiNo = InflateString(Space(3), 3, "0", False)
                            End If
                            ' The year is padded to 4 characters and converted with
                            ' VBStrToQDBIYear using the "XXXX" argument. A null year sends four
                            ' spaces through the same converter.
                            If LgchYrNo IsNot Nothing Then
                                .LgchYrNo = VBStrToQDBIYear(LgchYrNo.PadRight(4), "XXXX")
                            Else
                                .LgchYrNo = VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            ' The same pattern repeats for each text column: pad to the column
                            ' width, then call VBStrToHPStr with that width. For example, a log
                            ' type of "ADJ" becomes "ADJ" plus five spaces for the 8-wide column.
                            If LgchLogType IsNot Nothing Then
                                .LgchLogType = VBStrToHPStr(LgchLogType.PadRight(8), 8)
                            Else
                                .LgchLogType = VBStrToHPStr(Space(8), 8)
                            End If
                            If LgchLogValue IsNot Nothing Then
                                .LgchLogValue = VBStrToHPStr(LgchLogValue.PadRight(50), 50)
                            Else
                                .LgchLogValue = VBStrToHPStr(Space(50), 50)
                            End If
                            ' The log number is 10 wide and the sequence number below is 4 wide.
                            ' Both are carried as text, so any leading zeros in the member values
                            ' pass through as given.
                            If LgchLogNo IsNot Nothing Then
                                .LgchLogNo = VBStrToHPStr(LgchLogNo.PadRight(10), 10)
                            Else
                                .LgchLogNo = VBStrToHPStr(Space(10), 10)
                            End If
                            If LgchLogSeqNo IsNot Nothing Then
                                .LgchLogSeqNo = VBStrToHPStr(LgchLogSeqNo.PadRight(4), 4)
                            Else
                                .LgchLogSeqNo = VBStrToHPStr(Space(4), 4)
                            End If
                            If LgchFieldName IsNot Nothing Then
                                .LgchFieldName = VBStrToHPStr(LgchFieldName.PadRight(30), 30)
                            Else
                                .LgchFieldName = VBStrToHPStr(Space(30), 30)
                            End If
                            If LgchFromVal IsNot Nothing Then
                                ' The before and after values are the widest columns, at 80
                                ' characters each. The width is identical in both layouts, so a
                                ' change record keeps the same value text whichever format is
                                ' requested.
                                .LgchFromVal = VBStrToHPStr(LgchFromVal.PadRight(80), 80)
                            Else
                                .LgchFromVal = VBStrToHPStr(Space(80), 80)
                            End If
                            If LgchToVal IsNot Nothing Then
                                .LgchToVal = VBStrToHPStr(LgchToVal.PadRight(80), 80)
                            Else
                                .LgchToVal = VBStrToHPStr(Space(80), 80)
                            End If
                            ' Each of the ten miscellaneous flags is a single-character column. A
                            ' null or empty flag becomes one space. A longer string is passed to
                            ' VBStrToHPStr at its full length, because PadRight(1) never shortens
                            ' it.
                            If LgchMiscFlag1 IsNot Nothing Then
                                .LgchMiscFlag1 = VBStrToHPStr(LgchMiscFlag1.PadRight(1), 1)
                            Else
                                .LgchMiscFlag1 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag2 IsNot Nothing Then
                                .LgchMiscFlag2 = VBStrToHPStr(LgchMiscFlag2.PadRight(1), 1)
                            Else
                                .LgchMiscFlag2 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag3 IsNot Nothing Then
                                .LgchMiscFlag3 = VBStrToHPStr(LgchMiscFlag3.PadRight(1), 1)
                            Else
                                .LgchMiscFlag3 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag4 IsNot Nothing Then
                                .LgchMiscFlag4 = VBStrToHPStr(LgchMiscFlag4.PadRight(1), 1)
                            Else
                                .LgchMiscFlag4 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag5 IsNot Nothing Then
                                .LgchMiscFlag5 = VBStrToHPStr(LgchMiscFlag5.PadRight(1), 1)
                            Else
                                .LgchMiscFlag5 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag6 IsNot Nothing Then
                                .LgchMiscFlag6 = VBStrToHPStr(LgchMiscFlag6.PadRight(1), 1)
                            Else
                                .LgchMiscFlag6 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag7 IsNot Nothing Then
                                .LgchMiscFlag7 = VBStrToHPStr(LgchMiscFlag7.PadRight(1), 1)
                            Else
                                .LgchMiscFlag7 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag8 IsNot Nothing Then
                                .LgchMiscFlag8 = VBStrToHPStr(LgchMiscFlag8.PadRight(1), 1)
                            Else
                                .LgchMiscFlag8 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag9 IsNot Nothing Then
                                .LgchMiscFlag9 = VBStrToHPStr(LgchMiscFlag9.PadRight(1), 1)
                            Else
                                .LgchMiscFlag9 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag10 IsNot Nothing Then
                                .LgchMiscFlag10 = VBStrToHPStr(LgchMiscFlag10.PadRight(1), 1)
                            Else
                                .LgchMiscFlag10 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' The miscellaneous date is converted without a null check, since a
                            ' Date cannot be Nothing. It sits between the flags and the comment in
                            ' both layouts.
                            .LgchMiscDate = VBDateToHPUnsignedNum(LgchMiscDate)
                            If LgchComment IsNot Nothing Then
                                .LgchComment = VBStrToHPStr(LgchComment.PadRight(50), 50)
                            Else
                                .LgchComment = VBStrToHPStr(Space(50), 50)
                            End If
                            If LgchAuditId IsNot Nothing Then
                                ' The audit id gets 8 characters in the QDBI layout but only 4 in
                                ' the other one. An id such as "ABCDEF" therefore fits here but is
                                ' passed at 6 characters in the other branch.
                                .LgchAuditId = VBStrToHPStr(LgchAuditId.PadRight(8), 8)
                            Else
                                .LgchAuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            .LgchAuditDate = VBDateToHPUnsignedNum(LgchAuditDate)
                            ' The audit date and time are converted as numbers rather than text.
                            ' The time uses the same 8 and 0 arguments in both branches.
                            .LgchAuditTime = VarToHPUnsignedNum(LgchAuditTime, 8, 0)
                            ' Returning inside the With block hands back the layout's own string
                            ' form. Every LOG_CHANGE member has been assigned by this point.
                            Return sQDBIInt.AsString
                        End With
                    Catch lexcept As Exception
                        ' MsgBox shows the message and stack trace to the user and waits for it to
                        ' be dismissed before the exception is raised. Code running without a user
                        ' interface will stop at this call.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & lexcept.Message.ToString & "<stacktrace>" & lexcept.StackTrace.ToString)
                        ' The new ApplicationException carries the original message and stack
                        ' trace only as text. It does not pass the original exception as its inner
                        ' exception, so callers cannot catch the original type.
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & lexcept.Message.ToString & "<stacktrace>" & lexcept.StackTrace.ToString)
                    End Try
                ' Any format string other than "QDBI", including an empty one, selects the sHPInt
                ' layout.
                Case Else
                    Try
                        With sHPInt
                            ' The division is a plain 2-character text column in this layout. For
                            ' example, "7" becomes "7 ", whereas the QDBI branch sends it through
                            ' InflateString at width 3.
                            If LgchDiNo IsNot Nothing Then
                                .LgchDiNo = VBStrToHPStr(LgchDiNo.PadRight(2), 2)
                            Else
                                .LgchDiNo = VBStrToHPStr(Space(2), 2)
                            End If
                            ' The year here is a 2-character text column, with no year conversion.
                            ' A four-digit year such as "2024" is passed at full length, since
                            ' PadRight(2) does not cut it.
                            If LgchYrNo IsNot Nothing Then
                                .LgchYrNo = VBStrToHPStr(LgchYrNo.PadRight(2), 2)
                            Else
                                .LgchYrNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If LgchLogType IsNot Nothing Then
                                .LgchLogType = VBStrToHPStr(LgchLogType.PadRight(8), 8)
                            Else
                                .LgchLogType = VBStrToHPStr(Space(8), 8)
                            End If
                            If LgchLogValue IsNot Nothing Then
                                .LgchLogValue = VBStrToHPStr(LgchLogValue.PadRight(50), 50)
                            Else
                                .LgchLogValue = VBStrToHPStr(Space(50), 50)
                            End If
                            If LgchLogNo IsNot Nothing Then
                                .LgchLogNo = VBStrToHPStr(LgchLogNo.PadRight(10), 10)
                            Else
                                .LgchLogNo = VBStrToHPStr(Space(10), 10)
                            End If
                            If LgchLogSeqNo IsNot Nothing Then
                                .LgchLogSeqNo = VBStrToHPStr(LgchLogSeqNo.PadRight(4), 4)
                            Else
                                .LgchLogSeqNo = VBStrToHPStr(Space(4), 4)
                            End If
                            If LgchFieldName IsNot Nothing Then
                                .LgchFieldName = VBStrToHPStr(LgchFieldName.PadRight(30), 30)
                            Else
                                .LgchFieldName = VBStrToHPStr(Space(30), 30)
                            End If
                            If LgchFromVal IsNot Nothing Then
                                .LgchFromVal = VBStrToHPStr(LgchFromVal.PadRight(80), 80)
                            Else
                                .LgchFromVal = VBStrToHPStr(Space(80), 80)
                            End If
                            If LgchToVal IsNot Nothing Then
                                .LgchToVal = VBStrToHPStr(LgchToVal.PadRight(80), 80)
                            Else
                                .LgchToVal = VBStrToHPStr(Space(80), 80)
                            End If
                            ' The flags, the dates, the comment and the time columns match the
                            ' QDBI branch exactly. Only the division, year and audit-id handling
                            ' differs between the two branches.
                            If LgchMiscFlag1 IsNot Nothing Then
                                .LgchMiscFlag1 = VBStrToHPStr(LgchMiscFlag1.PadRight(1), 1)
                            Else
                                .LgchMiscFlag1 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag2 IsNot Nothing Then
                                .LgchMiscFlag2 = VBStrToHPStr(LgchMiscFlag2.PadRight(1), 1)
                            Else
                                .LgchMiscFlag2 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag3 IsNot Nothing Then
                                .LgchMiscFlag3 = VBStrToHPStr(LgchMiscFlag3.PadRight(1), 1)
                            Else
                                .LgchMiscFlag3 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag4 IsNot Nothing Then
                                .LgchMiscFlag4 = VBStrToHPStr(LgchMiscFlag4.PadRight(1), 1)
                            Else
                                .LgchMiscFlag4 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag5 IsNot Nothing Then
                                .LgchMiscFlag5 = VBStrToHPStr(LgchMiscFlag5.PadRight(1), 1)
                            Else
                                .LgchMiscFlag5 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag6 IsNot Nothing Then
                                .LgchMiscFlag6 = VBStrToHPStr(LgchMiscFlag6.PadRight(1), 1)
                            Else
                                .LgchMiscFlag6 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag7 IsNot Nothing Then
                                .LgchMiscFlag7 = VBStrToHPStr(LgchMiscFlag7.PadRight(1), 1)
                            Else
                                .LgchMiscFlag7 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag8 IsNot Nothing Then
                                .LgchMiscFlag8 = VBStrToHPStr(LgchMiscFlag8.PadRight(1), 1)
                            Else
                                .LgchMiscFlag8 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag9 IsNot Nothing Then
                                .LgchMiscFlag9 = VBStrToHPStr(LgchMiscFlag9.PadRight(1), 1)
                            Else
                                .LgchMiscFlag9 = VBStrToHPStr(Space(1), 1)
                            End If
                            If LgchMiscFlag10 IsNot Nothing Then
                                .LgchMiscFlag10 = VBStrToHPStr(LgchMiscFlag10.PadRight(1), 1)
                            Else
                                .LgchMiscFlag10 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' The miscellaneous date uses the same unsigned-number conversion as
                            ' in the QDBI branch.
                            .LgchMiscDate = VBDateToHPUnsignedNum(LgchMiscDate)
                            If LgchComment IsNot Nothing Then
                                .LgchComment = VBStrToHPStr(LgchComment.PadRight(50), 50)
                            Else
                                .LgchComment = VBStrToHPStr(Space(50), 50)
                            End If
                            If LgchAuditId IsNot Nothing Then
                                ' The audit id is 4 characters wide in this layout, half the QDBI
                                ' width.
                                .LgchAuditId = VBStrToHPStr(LgchAuditId.PadRight(4), 4)
                            Else
                                .LgchAuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            .LgchAuditDate = VBDateToHPUnsignedNum(LgchAuditDate)
                            .LgchAuditTime = VarToHPUnsignedNum(LgchAuditTime, 8, 0)
                            ' Returns the string form of sHPInt, fully assigned from the current
                            ' member values.
                            Return sHPInt.AsString
                        End With
                    Catch lexcept As Exception
                        ' The error handling is the same as in the QDBI branch: a blocking message
                        ' box, then an ApplicationException carrying the text.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & lexcept.Message.ToString & "<stacktrace>" & lexcept.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & lexcept.Message.ToString & "<stacktrace>" & lexcept.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure
End Class
