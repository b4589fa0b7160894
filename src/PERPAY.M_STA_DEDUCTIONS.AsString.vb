' Turns one state-deductions record into a fixed-width string in one of two layouts, chosen by a
' format code. AsString copies the structure's members into either the sQDBIInt or the sHPInt
' buffer: the sequence number, ten deduction codes, ten names, ten reference numbers, and the
' audit id, date and time. Each member goes through one of the imported conversion helpers, and
' the method then returns that buffer's own AsString. Both buffers are members of the structure,
' so each call overwrites the fields it sets before reading the buffer back. A failure in either
' path is shown in a message box and then rethrown as ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
    Partial Public Structure M_STA_DEDUCTIONS
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Callers choose the layout only through DataFormatString. The length and byte layout of
        ''' the result come from the buffer's own AsString, not from this method, which only fills
        ''' the buffer's fields.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' The code is normalised before matching, so "qdbi " and "QDBI" both pick the first
            ' path. Any other text, after trimming and uppercasing, goes to Case Else.
            Dim uDataFormat As String = Trim(UCase(DataFormatString))
            ' There are only two outcomes: the QDBI layout, or the default layout built in Case
            ' Else. Adding a new format code means adding a new Case here.
            Select Case uDataFormat
                Case "QDBI"
                    ' The Try covers every conversion in this path, so an error in any single
                    ' field aborts the whole record and no partial string is returned.
                    Try
                        ' With on a field of the structure writes straight into sQDBIInt. The
                        ' values set here stay in that member after the call returns.
                        With sQDBIInt
                            ' A missing sequence number becomes four blanks rather than an error,
                            ' so the buffer field is always given a value of the declared width.
                            If MsdSeqNo IsNot Nothing Then
                                ' PadRight only adds spaces and never shortens, so a value longer
                                ' than four characters reaches VBStrToHPStr at its full length.
                                ' For example, "7" becomes "7" followed by three spaces.
                                .MsdSeqNo = VBStrToHPStr(MsdSeqNo.PadRight(4), 4)
                            Else
                                .MsdSeqNo = VBStrToHPStr(Space(4), 4)
                            End If
                            ' Slots 0 to 9 of MsdStaDedCode map one-to-one onto buffer fields _1
                            ' to _10. If the array is Nothing or has fewer than ten elements, the
                            ' index access throws and control passes to the Catch below.
                            If MsdStaDedCode(0) IsNot Nothing Then
                                .MsdStaDedCode_1 = VBStrToHPStr(MsdStaDedCode(0).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_1 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(1) IsNot Nothing Then
                                .MsdStaDedCode_2 = VBStrToHPStr(MsdStaDedCode(1).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_2 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(2) IsNot Nothing Then
                                .MsdStaDedCode_3 = VBStrToHPStr(MsdStaDedCode(2).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_3 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(3) IsNot Nothing Then
                                .MsdStaDedCode_4 = VBStrToHPStr(MsdStaDedCode(3).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_4 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(4) IsNot Nothing Then
                                .MsdStaDedCode_5 = VBStrToHPStr(MsdStaDedCode(4).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_5 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(5) IsNot Nothing Then
                                .MsdStaDedCode_6 = VBStrToHPStr(MsdStaDedCode(5).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_6 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(6) IsNot Nothing Then
                                .MsdStaDedCode_7 = VBStrToHPStr(MsdStaDedCode(6).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_7 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(7) IsNot Nothing Then
                                .MsdStaDedCode_8 = VBStrToHPStr(MsdStaDedCode(7).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_8 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(8) IsNot Nothing Then
                                .MsdStaDedCode_9 = VBStrToHPStr(MsdStaDedCode(8).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_9 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(9) IsNot Nothing Then
                                .MsdStaDedCode_10 = VBStrToHPStr(MsdStaDedCode(9).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_10 = VBStrToHPStr(Space(4), 4)
                            End If
                            ' Names use a width of 12 where codes use 4. For example, "PAYE" is
                            ' padded with eight spaces to fill the 12-character field, and a
                            ' Nothing slot becomes twelve blanks.
                            If MsdStaDedName(0) IsNot Nothing Then
                                .MsdStaDedName_1 = VBStrToHPStr(MsdStaDedName(0).PadRight(12), 12)
                            Else
                                .MsdStaDedName_1 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(1) IsNot Nothing Then
                                .MsdStaDedName_2 = VBStrToHPStr(MsdStaDedName(1).PadRight(12), 12)
                            Else
                                .MsdStaDedName_2 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(2) IsNot Nothing Then
                                .MsdStaDedName_3 = VBStrToHPStr(MsdStaDedName(2).PadRight(12), 12)
                            Else
                                .MsdStaDedName_3 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(3) IsNot Nothing Then
                                .MsdStaDedName_4 = VBStrToHPStr(MsdStaDedName(3).PadRight(12), 12)
                            Else
                                .MsdStaDedName_4 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(4) IsNot Nothing Then
                                .MsdStaDedName_5 = VBStrToHPStr(MsdStaDedName(4).PadRight(12), 12)
                            Else
                                .MsdStaDedName_5 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(5) IsNot Nothing Then
                                .MsdStaDedName_6 = VBStrToHPStr(MsdStaDedName(5).PadRight(12), 12)
                            Else
                                .MsdStaDedName_6 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(6) IsNot Nothing Then
                                .MsdStaDedName_7 = VBStrToHPStr(MsdStaDedName(6).PadRight(12), 12)
                            Else
                                .MsdStaDedName_7 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(7) IsNot Nothing Then
                                .MsdStaDedName_8 = VBStrToHPStr(MsdStaDedName(7).PadRight(12), 12)
                            Else
                                .MsdStaDedName_8 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(8) IsNot Nothing Then
                                .MsdStaDedName_9 = VBStrToHPStr(MsdStaDedName(8).PadRight(12), 12)
                            Else
                                .MsdStaDedName_9 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(9) IsNot Nothing Then
                                .MsdStaDedName_10 = VBStrToHPStr(MsdStaDedName(9).PadRight(12), 12)
                            Else
                                .MsdStaDedName_10 = VBStrToHPStr(Space(12), 12)
                            End If
                            ' Reference numbers are not null-checked here. Each value is handed to
                            ' VarToHPUnsignedNum with 4 digits and 0 decimals, and that helper
                            ' decides how missing or non-numeric input is treated.
                            .MsdStaDedRefNo_1 = VarToHPUnsignedNum(MsdStaDedRefNo(0), 4, 0)
                            .MsdStaDedRefNo_2 = VarToHPUnsignedNum(MsdStaDedRefNo(1), 4, 0)
                            .MsdStaDedRefNo_3 = VarToHPUnsignedNum(MsdStaDedRefNo(2), 4, 0)
                            .MsdStaDedRefNo_4 = VarToHPUnsignedNum(MsdStaDedRefNo(3), 4, 0)
                            .MsdStaDedRefNo_5 = VarToHPUnsignedNum(MsdStaDedRefNo(4), 4, 0)
                            .MsdStaDedRefNo_6 = VarToHPUnsignedNum(MsdStaDedRefNo(5), 4, 0)
                            .MsdStaDedRefNo_7 = VarToHPUnsignedNum(MsdStaDedRefNo(6), 4, 0)
                            .MsdStaDedRefNo_8 = VarToHPUnsignedNum(MsdStaDedRefNo(7), 4, 0)
                            .MsdStaDedRefNo_9 = VarToHPUnsignedNum(MsdStaDedRefNo(8), 4, 0)
                            .MsdStaDedRefNo_10 = VarToHPUnsignedNum(MsdStaDedRefNo(9), 4, 0)
                            ' In this path the audit id is padded to eight characters before
                            ' conversion.
                            If MsdAuditId IsNot Nothing Then
                                .MsdAuditId = VBStrToHPStr(MsdAuditId.PadRight(8), 8)
                            Else
                                .MsdAuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            ' The date goes through its own helper rather than VarToHPUnsignedNum,
                            ' so no width or decimal count is passed from here.
                            .MsdAuditDate = VBDateToHPUnsignedNum(MsdAuditDate)
                            ' Audit time uses 8 digits and 0 decimals, twice the digit count given
                            ' for the reference numbers.
                            .MsdAuditTime = VarToHPUnsignedNum(MsdAuditTime, 8, 0)
                            ' The return sits inside the With and the Try, so a failure inside the
                            ' buffer's AsString is caught and reported the same way as a field
                            ' conversion failure.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' MsgBox shows a dialog before the rethrow, so in an interactive session
                        ' the exception does not propagate until the user dismisses it.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_STA_DEDUCTIONS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The new exception carries the original message and stack trace only as
                        ' text, and no inner exception is attached. Code catching this sees
                        ' ApplicationException whatever the underlying error type was.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_STA_DEDUCTIONS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' The default layout fills sHPInt. The string fields use the same null-to-blank
                ' rule as above, but the numeric fields and the date use the COMP helpers instead
                ' of the unsigned-number helpers.
                Case Else
                    ' As in the first path, any field failure aborts the record, and nothing is
                    ' returned except through the rethrow.
                    Try
                        ' With writes into the sHPInt member of the structure, so its fields keep
                        ' the values from the most recent default-format call.
                        With sHPInt
                            ' A missing sequence number again becomes four blanks, so every string
                            ' field in the buffer is set on each call.
                            If MsdSeqNo IsNot Nothing Then
                                .MsdSeqNo = VBStrToHPStr(MsdSeqNo.PadRight(4), 4)
                            Else
                                .MsdSeqNo = VBStrToHPStr(Space(4), 4)
                            End If
                            ' The ten code slots map in the same order as in the QDBI path, and
                            ' the same rule holds: an array shorter than ten elements throws into
                            ' the Catch below.
                            If MsdStaDedCode(0) IsNot Nothing Then
                                .MsdStaDedCode_1 = VBStrToHPStr(MsdStaDedCode(0).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_1 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(1) IsNot Nothing Then
                                .MsdStaDedCode_2 = VBStrToHPStr(MsdStaDedCode(1).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_2 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(2) IsNot Nothing Then
                                .MsdStaDedCode_3 = VBStrToHPStr(MsdStaDedCode(2).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_3 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(3) IsNot Nothing Then
                                .MsdStaDedCode_4 = VBStrToHPStr(MsdStaDedCode(3).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_4 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(4) IsNot Nothing Then
                                .MsdStaDedCode_5 = VBStrToHPStr(MsdStaDedCode(4).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_5 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(5) IsNot Nothing Then
                                .MsdStaDedCode_6 = VBStrToHPStr(MsdStaDedCode(5).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_6 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(6) IsNot Nothing Then
                                .MsdStaDedCode_7 = VBStrToHPStr(MsdStaDedCode(6).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_7 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(7) IsNot Nothing Then
                                .MsdStaDedCode_8 = VBStrToHPStr(MsdStaDedCode(7).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_8 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(8) IsNot Nothing Then
                                .MsdStaDedCode_9 = VBStrToHPStr(MsdStaDedCode(8).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_9 = VBStrToHPStr(Space(4), 4)
                            End If
                            If MsdStaDedCode(9) IsNot Nothing Then
                                .MsdStaDedCode_10 = VBStrToHPStr(MsdStaDedCode(9).PadRight(4), 4)
                            Else
                                .MsdStaDedCode_10 = VBStrToHPStr(Space(4), 4)
                            End If
                            ' Name slots are again padded to twelve characters. Text longer than
                            ' twelve characters is not trimmed here and is passed whole to
                            ' VBStrToHPStr.
                            If MsdStaDedName(0) IsNot Nothing Then
                                .MsdStaDedName_1 = VBStrToHPStr(MsdStaDedName(0).PadRight(12), 12)
                            Else
                                .MsdStaDedName_1 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(1) IsNot Nothing Then
                                .MsdStaDedName_2 = VBStrToHPStr(MsdStaDedName(1).PadRight(12), 12)
                            Else
                                .MsdStaDedName_2 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(2) IsNot Nothing Then
                                .MsdStaDedName_3 = VBStrToHPStr(MsdStaDedName(2).PadRight(12), 12)
                            Else
                                .MsdStaDedName_3 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(3) IsNot Nothing Then
                                .MsdStaDedName_4 = VBStrToHPStr(MsdStaDedName(3).PadRight(12), 12)
                            Else
                                .MsdStaDedName_4 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(4) IsNot Nothing Then
                                .MsdStaDedName_5 = VBStrToHPStr(MsdStaDedName(4).PadRight(12), 12)
                            Else
                                .MsdStaDedName_5 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(5) IsNot Nothing Then
                                .MsdStaDedName_6 = VBStrToHPStr(MsdStaDedName(5).PadRight(12), 12)
                            Else
                                .MsdStaDedName_6 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(6) IsNot Nothing Then
                                .MsdStaDedName_7 = VBStrToHPStr(MsdStaDedName(6).PadRight(12), 12)
                            Else
                                .MsdStaDedName_7 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(7) IsNot Nothing Then
                                .MsdStaDedName_8 = VBStrToHPStr(MsdStaDedName(7).PadRight(12), 12)
                            Else
                                .MsdStaDedName_8 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(8) IsNot Nothing Then
                                .MsdStaDedName_9 = VBStrToHPStr(MsdStaDedName(8).PadRight(12), 12)
                            Else
                                .MsdStaDedName_9 = VBStrToHPStr(Space(12), 12)
                            End If
                            If MsdStaDedName(9) IsNot Nothing Then
                                .MsdStaDedName_10 = VBStrToHPStr(MsdStaDedName(9).PadRight(12), 12)
                            Else
                                .MsdStaDedName_10 = VBStrToHPStr(Space(12), 12)
                            End If
                            ' VarToCOMP receives the same 4-digit, 0-decimal shape as the unsigned
                            ' helper in the other path, so only the target encoding differs for
                            ' reference numbers.
                            .MsdStaDedRefNo_1 = VarToCOMP(MsdStaDedRefNo(0), 4, 0)
                            .MsdStaDedRefNo_2 = VarToCOMP(MsdStaDedRefNo(1), 4, 0)
                            .MsdStaDedRefNo_3 = VarToCOMP(MsdStaDedRefNo(2), 4, 0)
                            .MsdStaDedRefNo_4 = VarToCOMP(MsdStaDedRefNo(3), 4, 0)
                            .MsdStaDedRefNo_5 = VarToCOMP(MsdStaDedRefNo(4), 4, 0)
                            .MsdStaDedRefNo_6 = VarToCOMP(MsdStaDedRefNo(5), 4, 0)
                            .MsdStaDedRefNo_7 = VarToCOMP(MsdStaDedRefNo(6), 4, 0)
                            .MsdStaDedRefNo_8 = VarToCOMP(MsdStaDedRefNo(7), 4, 0)
                            .MsdStaDedRefNo_9 = VarToCOMP(MsdStaDedRefNo(8), 4, 0)
                            .MsdStaDedRefNo_10 = VarToCOMP(MsdStaDedRefNo(9), 4, 0)
                            ' In this path the audit id is padded to four characters, and a
                            ' Nothing value becomes four blanks.
                            If MsdAuditId IsNot Nothing Then
                                .MsdAuditId = VBStrToHPStr(MsdAuditId.PadRight(4), 4)
                            Else
                                .MsdAuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            ' The date is converted by VBDateToCOMP. As in the other path, no
                            ' width is passed from this call site.
                            .MsdAuditDate = VBDateToCOMP(MsdAuditDate)
                            ' Audit time keeps its 8-digit, 0-decimal shape in both layouts.
                            .MsdAuditTime = VarToCOMP(MsdAuditTime, 8, 0)
                            ' The string returned is the default buffer's own rendering of the
                            ' fields set above, taken while still inside the Try.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' The error text is the same in both paths, so the message does not show
                        ' which format code was requested.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_STA_DEDUCTIONS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' Callers get ApplicationException from either path, so a handler written
                        ' for one layout also covers the other.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_STA_DEDUCTIONS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure

End Class
