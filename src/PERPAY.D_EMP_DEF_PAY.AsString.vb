' Converts one deferred-pay record between its in-memory fields and a fixed-width text record,
' using one of two layouts chosen by a format string. AsString encodes and pads each field into
' the layout buffer sQDBIInt when the format is QDBI, and into sHPInt otherwise, then returns that
' buffer's text. FromString parses text into the same buffer and decodes each field into a new
' record. Both buffers are fields of this structure, so each call overwrites them on the instance
' it runs on. ObjectToString and StringToObject expose the pair through IMasterfileRetriever, and
' failures inside the conversion blocks show a message box before being rethrown.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Structure D_EMP_DEF_PAY
        Implements IMasterfileRetriever
#Region " Data Fields "

#End Region

#Region " Object Functions "

        ''' <summary>
        ''' Serialises the current field values into one fixed-width record string and works as the
        ''' inverse of FromString. Each field is written with an encoder whose decoder is used for
        ''' the same field there, for example VBDateToCOMP here and COMPToVBDate there.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Assigned only as the last step of each Try, so when a conversion fails the exception
            ' is rethrown and Return is never reached with an unset value.
            Dim Result As String
            Const C_EMPTY_STRING As String = ""

            Const PROC_NAME As String = "public AsString"
            Const CLASS_NAME As String = "PERPAY"
            Const STRUCT_NAME As String = "D_EMP_DEF_PAY"

            ' Trimming and upper-casing lets "qdbi" or " QDBI " pick the QDBI layout; every other
            ' value, including an empty string, falls to Case Else and the HP layout.
            Select Case Trim(UCase(DataFormatString))

                Case ("QDBI")
                    Try
                        ' The QDBI buffer is a field of this structure, so its values from any
                        ' earlier call are overwritten field by field here. DedSsn0, DedDiSsn2,
                        ' DedSsn02, DedSsn2, DedDistNo and DedYearNo are not written in this
                        ' layout.
                        With sQDBIInt
                            ' Each string field follows one pattern: PadRight brings it up to at
                            ' least the field width, and Nothing is replaced by that many spaces.
                            ' So "AB" with a width of 6 becomes "AB" plus four spaces, and Nothing
                            ' becomes six spaces. PadRight never shortens a longer value.
                            If Me.DedDiSsn IsNot Nothing Then
                                ' Unlike the other string fields, DedDiSsn goes through
                                ' InflateString with width 3 and fill "0" here, while the HP
                                ' layout stores it as a plain 2-character string.
                                .DedDiSsn = QSSHPNET.InflateString(Me.DedDiSsn.PadRight(3), 3, "0", False)
                            Else
                                .DedDiSsn = QSSHPNET.InflateString(C_EMPTY_STRING.PadRight(3), 3, "0", False)
                            End If
                            ' Numeric fields pass the value with two count arguments; DedSsn uses
                            ' 9 and 0 in both layouts.
                            .DedSsn = QSSHPNET.VarToHPUnsignedNum(Me.DedSsn, 9, 0)
                            If Me.DedYrNo IsNot Nothing Then
                                ' In QDBI the year is written through VBStrToQDBIYear at width 4
                                ' with "XXXX", whereas the HP layout keeps it as a 2-character
                                ' string. FromString reads it back with QDBIYearToVBStr and "XX".
                                .DedYrNo = QSSHPNET.VBStrToQDBIYear(Me.DedYrNo.PadRight(4), "XXXX")
                            Else
                                .DedYrNo = QSSHPNET.VBStrToQDBIYear(C_EMPTY_STRING.PadRight(4), "XXXX")
                            End If

                            .DedWrNo = QSSHPNET.VarToHPUnsignedNum(Me.DedWrNo, 8, 0)
                            ' Dates are stored through VBDateToHPUnsignedNum in QDBI and through
                            ' VBDateToCOMP in the HP layout; FromString uses HPUnsignedNumToVBDate
                            ' and COMPToVBDate respectively.
                            .DedDatePaid = QSSHPNET.VBDateToHPUnsignedNum(Me.DedDatePaid)
                            If Me.DedPostingCtl IsNot Nothing Then
                                .DedPostingCtl = QSSHPNET.VBStrToHPStr(Me.DedPostingCtl.PadRight(6), 6)
                            Else
                                .DedPostingCtl = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(6), 6)
                            End If
                            If Me.DedPaySched IsNot Nothing Then
                                .DedPaySched = QSSHPNET.VBStrToHPStr(Me.DedPaySched.PadRight(6), 6)
                            Else
                                .DedPaySched = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(6), 6)
                            End If
                            If Me.DedPayrollNo IsNot Nothing Then
                                .DedPayrollNo = QSSHPNET.VBStrToHPStr(Me.DedPayrollNo.PadRight(2), 2)
                            Else
                                .DedPayrollNo = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(2), 2)
                            End If
                            If Me.DedNumDefPays IsNot Nothing Then
                                .DedNumDefPays = QSSHPNET.VBStrToHPStr(Me.DedNumDefPays.PadRight(2), 2)
                            Else
                                .DedNumDefPays = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(2), 2)
                            End If
                            If Me.DedNumTotPays IsNot Nothing Then
                                .DedNumTotPays = QSSHPNET.VBStrToHPStr(Me.DedNumTotPays.PadRight(2), 2)
                            Else
                                .DedNumTotPays = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(2), 2)
                            End If
                            ' The amount is the only signed number in this layout.
                            ' QDBISignedNumToVar reads it back in FromString and is given the same
                            ' 2 as its last argument.
                            .DedAmount = QSSHPNET.VarToQDBISignedNum(Me.DedAmount, 5, 2)
                            If Me.DedVdNo IsNot Nothing Then
                                .DedVdNo = QSSHPNET.VBStrToHPStr(Me.DedVdNo.PadRight(4), 4)
                            Else
                                .DedVdNo = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(4), 4)
                            End If
                            If Me.DedFlag IsNot Nothing Then
                                .DedFlag = QSSHPNET.VBStrToHPStr(Me.DedFlag.PadRight(2), 2)
                            Else
                                .DedFlag = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(2), 2)
                            End If
                            If Me.DedRfu IsNot Nothing Then
                                .DedRfu = QSSHPNET.VBStrToHPStr(Me.DedRfu.PadRight(50), 50)
                            Else
                                .DedRfu = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(50), 50)
                            End If
                            If Me.DedAuditId IsNot Nothing Then
                                ' DedAuditId is 8 characters in the QDBI layout but 4 in the HP
                                ' layout below.
                                .DedAuditId = QSSHPNET.VBStrToHPStr(Me.DedAuditId.PadRight(8), 8)
                            Else
                                .DedAuditId = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(8), 8)
                            End If
                            .DedAuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.DedAuditDate)
                            .DedAuditTime = QSSHPNET.VarToHPUnsignedNum(Me.DedAuditTime, 8, 0)

                            ' The text comes from the layout buffer's own AsString, so field order
                            ' and total length are fixed by that buffer's definition rather than
                            ' by the order of the assignments above.
                            Result = sQDBIInt.AsString
                        End With
                    Catch ex As System.Exception
                        ' MsgBox blocks the calling thread until the dialog is dismissed, and only
                        ' then is the exception rethrown.
                        MsgBox("Error in " & PROC_NAME & ".  Class>" & CLASS_NAME & " and structure>" & STRUCT_NAME & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                        ' The new ApplicationException carries the original message and stack
                        ' trace only as text; the original exception is not attached as its
                        ' InnerException.
                        Throw (New System.ApplicationException("Error in " & PROC_NAME & ".  Class>" & CLASS_NAME & " and structure>" & STRUCT_NAME & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                    End Try

                ' The HP layout also stores a second SSN group (DedDiSsn2, DedSsn02, DedSsn2) and
                ' separate DedDistNo and DedYearNo fields, none of which the QDBI branch writes.
                Case Else
                    Try
                        With sHPInt
                            If Me.DedDiSsn IsNot Nothing Then
                                .DedDiSsn = QSSHPNET.VBStrToHPStr(Me.DedDiSsn.PadRight(2), 2)
                            Else
                                .DedDiSsn = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(2), 2)
                            End If
                            ' DedSsn0 and DedSsn02 are each written with counts 1 and 0.
                            .DedSsn0 = QSSHPNET.VarToHPUnsignedNum(Me.DedSsn0, 1, 0)
                            .DedSsn = QSSHPNET.VarToHPUnsignedNum(Me.DedSsn, 9, 0)
                            If Me.DedDiSsn2 IsNot Nothing Then
                                .DedDiSsn2 = QSSHPNET.VBStrToHPStr(Me.DedDiSsn2.PadRight(2), 2)
                            Else
                                .DedDiSsn2 = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(2), 2)
                            End If
                            .DedSsn02 = QSSHPNET.VarToHPUnsignedNum(Me.DedSsn02, 1, 0)
                            .DedSsn2 = QSSHPNET.VarToHPUnsignedNum(Me.DedSsn2, 9, 0)
                            If Me.DedYrNo IsNot Nothing Then
                                .DedYrNo = QSSHPNET.VBStrToHPStr(Me.DedYrNo.PadRight(2), 2)
                            Else
                                .DedYrNo = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(2), 2)
                            End If
                            If Me.DedDistNo IsNot Nothing Then
                                .DedDistNo = QSSHPNET.VBStrToHPStr(Me.DedDistNo.PadRight(2), 2)
                            Else
                                .DedDistNo = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(2), 2)
                            End If
                            If Me.DedYearNo IsNot Nothing Then
                                .DedYearNo = QSSHPNET.VBStrToHPStr(Me.DedYearNo.PadRight(2), 2)
                            Else
                                .DedYearNo = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(2), 2)
                            End If

                            .DedWrNo = QSSHPNET.VarToHPUnsignedNum(Me.DedWrNo, 8, 0)
                            .DedDatePaid = QSSHPNET.VBDateToCOMP(Me.DedDatePaid)
                            If Me.DedPostingCtl IsNot Nothing Then
                                .DedPostingCtl = QSSHPNET.VBStrToHPStr(Me.DedPostingCtl.PadRight(6), 6)
                            Else
                                .DedPostingCtl = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(6), 6)
                            End If
                            If Me.DedPaySched IsNot Nothing Then
                                .DedPaySched = QSSHPNET.VBStrToHPStr(Me.DedPaySched.PadRight(6), 6)
                            Else
                                .DedPaySched = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(6), 6)
                            End If
                            If Me.DedPayrollNo IsNot Nothing Then
                                .DedPayrollNo = QSSHPNET.VBStrToHPStr(Me.DedPayrollNo.PadRight(2), 2)
                            Else
                                .DedPayrollNo = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(2), 2)
                            End If
                            If Me.DedNumDefPays IsNot Nothing Then
                                .DedNumDefPays = QSSHPNET.VBStrToHPStr(Me.DedNumDefPays.PadRight(2), 2)
                            Else
                                .DedNumDefPays = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(2), 2)
                            End If
                            If Me.DedNumTotPays IsNot Nothing Then
                                .DedNumTotPays = QSSHPNET.VBStrToHPStr(Me.DedNumTotPays.PadRight(2), 2)
                            Else
                                .DedNumTotPays = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(2), 2)
                            End If
                            ' VarToCOMP3 takes the same 5 and 2 that COMP3ToVar receives in
                            ' FromString, so a value written here is read back with matching
                            ' arguments.
                            .DedAmount = QSSHPNET.VarToCOMP3(Me.DedAmount, 5, 2)
                            If Me.DedVdNo IsNot Nothing Then
                                .DedVdNo = QSSHPNET.VBStrToHPStr(Me.DedVdNo.PadRight(4), 4)
                            Else
                                .DedVdNo = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(4), 4)
                            End If
                            If Me.DedFlag IsNot Nothing Then
                                .DedFlag = QSSHPNET.VBStrToHPStr(Me.DedFlag.PadRight(2), 2)
                            Else
                                .DedFlag = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(2), 2)
                            End If
                            If Me.DedRfu IsNot Nothing Then
                                .DedRfu = QSSHPNET.VBStrToHPStr(Me.DedRfu.PadRight(50), 50)
                            Else
                                .DedRfu = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(50), 50)
                            End If
                            If Me.DedAuditId IsNot Nothing Then
                                .DedAuditId = QSSHPNET.VBStrToHPStr(Me.DedAuditId.PadRight(4), 4)
                            Else
                                .DedAuditId = QSSHPNET.VBStrToHPStr(C_EMPTY_STRING.PadRight(4), 4)
                            End If
                            .DedAuditDate = QSSHPNET.VBDateToCOMP(Me.DedAuditDate)
                            ' DedAuditTime uses VarToCOMP here but VarToHPUnsignedNum in QDBI,
                            ' each with 8 and 0.
                            .DedAuditTime = QSSHPNET.VarToCOMP(Me.DedAuditTime, 8, 0)

                            Result = sHPInt.AsString
                        End With
                    Catch ex As System.Exception
                        MsgBox("Error in " & PROC_NAME & ".  Class>" & CLASS_NAME & " and structure>" & STRUCT_NAME & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                        Throw (New System.ApplicationException("Error in " & PROC_NAME & ".  Class>" & CLASS_NAME & " and structure>" & STRUCT_NAME & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                    End Try

            End Select

            ' Reached only when the selected branch finished without an exception.
            Return Result
        End Function

        ''' <summary>
        ''' Parses a record string in the chosen layout and returns a new D_EMP_DEF_PAY. The
        ''' instance it is called on only supplies the parsing buffer, which is replaced with the
        ''' parsed layout as a side effect.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_DEF_PAY

            Dim MsgString As String
            Dim Temp As D_EMP_DEF_PAY

            Const PROC_NAME As String = "Public FromString"
            Const CLASS_NAME As String = "PERPAY"
            Const STRUCT_NAME As String = "D_EMP_DEF_PAY"

            Try
                ' The record starts from the one-argument constructor, so any field a branch does
                ' not assign keeps the value that constructor gives it. In the QDBI branch that
                ' applies to DedSsn0 and DedSsn02.
                Temp = New D_EMP_DEF_PAY(Nothing)
                ' Same format rule as AsString: the value is trimmed and upper-cased, "QDBI"
                ' selects the QDBI layout and anything else selects the HP layout. The same format
                ' string must therefore be used for both directions.
                Select Case Trim(UCase(DataFormatString))

                    Case ("QDBI")
                        ' The buffer's FromString returns a parsed copy that replaces this
                        ' instance's sQDBIInt, so the buffer keeps the last parsed record until
                        ' the next call.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With Temp
                            ' DedDiSsn is deflated to 2 characters with fill "0", the counterpart
                            ' of the 3-character InflateString used when writing.
                            .DedDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.DedDiSsn), 2, "0", True)
                            .DedSsn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DedSsn), 0)
                            ' DedDiSsn2, DedSsn2 and DedDistNo are all taken from the buffer's
                            ' DedDiSsn and DedSsn. After a QDBI read, DedDiSsn2 and DedDistNo
                            ' therefore equal DedDiSsn, and DedSsn2 equals DedSsn.
                            .DedDiSsn2 = QSSHPNET.DeflateString(New String(sQDBIInt.DedDiSsn), 2, "0", True)
                            .DedSsn2 = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DedSsn), 0)
                            ' DedYrNo and DedYearNo are both decoded from the same 4-character
                            ' buffer year with "XX", so they hold the same value after a QDBI
                            ' read.
                            .DedYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.DedYrNo), "XX")
                            .DedDistNo = QSSHPNET.DeflateString(New String(sQDBIInt.DedDiSsn), 2, "0", True)
                            .DedYearNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.DedYrNo), "XX")
                            .DedWrNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DedWrNo), 0)
                            .DedDatePaid = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DedDatePaid))
                            .DedPostingCtl = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DedPostingCtl))
                            .DedPaySched = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DedPaySched))
                            .DedPayrollNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DedPayrollNo))
                            .DedNumDefPays = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DedNumDefPays))
                            .DedNumTotPays = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DedNumTotPays))
                            ' Only 2 is passed here, while COMP3ToVar in the HP branch also
                            ' receives 5.
                            .DedAmount = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DedAmount), 2)
                            .DedVdNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DedVdNo))
                            .DedFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DedFlag))
                            .DedRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DedRfu))
                            .DedAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DedAuditId))
                            .DedAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DedAuditDate))
                            .DedAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DedAuditTime), 0)
                        End With

                    Case Else
                        ' Every HP field, including the second SSN group, DedDistNo and DedYearNo,
                        ' is decoded from its own buffer field, unlike the QDBI branch above.
                        sHPInt = sHPInt.FromString(str)
                        With Temp
                            .DedDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DedDiSsn))
                            .DedSsn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DedSsn0), 0)
                            .DedSsn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DedSsn), 0)
                            .DedDiSsn2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.DedDiSsn2))
                            .DedSsn02 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DedSsn02), 0)
                            .DedSsn2 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DedSsn2), 0)
                            .DedYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DedYrNo))
                            .DedDistNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DedDistNo))
                            .DedYearNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DedYearNo))
                            .DedWrNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DedWrNo), 0)
                            ' Dates go through COMPToVBDate and the audit time through COMPToVar,
                            ' the decoders matching VBDateToCOMP and VarToCOMP in AsString.
                            .DedDatePaid = QSSHPNET.COMPToVBDate(New String(sHPInt.DedDatePaid))
                            .DedPostingCtl = QSSHPNET.HPStrToVBStr(New String(sHPInt.DedPostingCtl))
                            .DedPaySched = QSSHPNET.HPStrToVBStr(New String(sHPInt.DedPaySched))
                            .DedPayrollNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DedPayrollNo))
                            .DedNumDefPays = QSSHPNET.HPStrToVBStr(New String(sHPInt.DedNumDefPays))
                            .DedNumTotPays = QSSHPNET.HPStrToVBStr(New String(sHPInt.DedNumTotPays))
                            ' COMP3ToVar gets the same 5 and 2 that AsString passes to VarToCOMP3.
                            .DedAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.DedAmount), 5, 2)
                            .DedVdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DedVdNo))
                            .DedFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.DedFlag))
                            .DedRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.DedRfu))
                            .DedAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DedAuditId))
                            .DedAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DedAuditDate))
                            .DedAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.DedAuditTime), 0)
                        End With

                End Select

                ' Temp is a structure, so the caller receives its own copy, independent of this
                ' instance's parsing buffer.
                Return Temp

            Catch ex As System.Exception
                ' The message is built once and used for both the dialog and the rethrown
                ' exception, so both show the same text.
                MsgString = "Error in " & PROC_NAME & ".  Class>" & CLASS_NAME & " and structure>" & STRUCT_NAME & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString
                MsgBox(MsgString, MsgBoxStyle.OkOnly)
                ' Callers see ApplicationException for any failure in this block, whatever the
                ' original exception type was.
                Throw (New System.ApplicationException(MsgString))
            End Try

        End Function

        ''' <summary>
        ''' Delegates to AsString, so the record text is produced from this instance's fields using
        ''' the same format rule.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Delegates to FromString. The returned structure is boxed as IMasterfileRetriever, so
        ''' callers must cast it back to D_EMP_DEF_PAY to reach its fields, and this instance's
        ''' parsing buffer is replaced as a side effect.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

#End Region

    End Structure

End Class
