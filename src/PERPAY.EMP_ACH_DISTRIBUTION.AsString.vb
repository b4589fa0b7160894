' Serializes one employee ACH distribution record into a fixed-width row in one of two layouts,
' chosen by the format argument. Each branch copies every value field by field into a layout
' buffer, sQDBIInt or sHPInt, converting through QSSHPNET helpers: text is space-padded to its
' column width, numbers use helper-specific arguments, and dates go through VBDateToHPUnsignedNum.
' Once every column is set, the buffer's own AsString produces the row. A failure in any
' conversion shows a message box and then raises an ApplicationException, so the caller never
' receives a partial row.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Partial Public Class PERPAY
    Partial Structure EMP_ACH_DISTRIBUTION
        Implements IMasterfileRetriever
        ' -----------------------------------------------------------------------------
        ' function AsString(DataFormatString) as String
        '
        '   This function returns a string representing the data in the structure of
        ' class PERPAY where the data is formate to the data format given in DataFormatString.
        '
        ' Accepted Values for DataFormatString:
        ' "HP"   Assume all VBStr variables are in fact HPStr variables
        ' "QDBI" Assume all VBStr variables are in fact QDBIStr variables
        '
        '**String values passed in to variables that are Arrays of Characters are
        ' truncated to the size of the array if necessary**
        '
        ' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Returns the record as one fixed-width row. "QDBI" selects the QDBI layout, and any other
        ''' value, including "HP" or an empty string, selects the HP layout. The QDBI row never
        ''' carries EadAmtValue, EadCode or EadLastUsedDatePaid, because only the HP branch writes
        ''' them.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Every path through the Select either assigns this from a buffer's AsString or
            ' throws, so it is never returned unassigned.
            Dim ReturnStringValue As String
            ' The format is upper-cased and trimmed before matching, so " qdbi " becomes "QDBI"
            ' and takes the QDBI branch; anything that does not reduce to exactly "QDBI" falls to
            ' Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Every column of sQDBIInt is overwritten below, so no value left over
                        ' from an earlier call survives into the row.
                        With sQDBIInt
                            If EadDiSsn IsNot Nothing Then
                                ' In this layout EadDiSsn is three wide and goes through
                                ' InflateString with a "0" fill, not VBStrToHPStr, unlike the
                                ' two-wide HP column; a Nothing value becomes three spaces first.
                                .EadDiSsn = QSSHPNET.InflateString(EadDiSsn.PadRight(3), 3, "0", False)
                            Else
                                .EadDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If EadSsn IsNot Nothing Then
                                ' PadRight only lengthens, so "12345" becomes "12345" plus four
                                ' spaces. A value longer than 9 reaches the helper at full length,
                                ' and any cut to the column width is left to the helper. The same
                                ' pattern, with Space(n) for Nothing, holds for every text column.
                                .EadSsn = QSSHPNET.VBStrToHPStr(EadSsn.PadRight(9), 9)
                            Else
                                .EadSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            If EadEmpAchSeq IsNot Nothing Then
                                .EadEmpAchSeq = QSSHPNET.VBStrToHPStr(EadEmpAchSeq.PadRight(4), 4)
                            Else
                                .EadEmpAchSeq = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If EadName IsNot Nothing Then
                                .EadName = QSSHPNET.VBStrToHPStr(EadName.PadRight(30), 30)
                            Else
                                .EadName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' Numeric values are passed to the helper as they are, with no Nothing
                            ' check here. Both sequence numbers use the arguments 2, 0 in both
                            ' layouts.
                            .EadRSeqNo = QSSHPNET.VarToHPUnsignedNum(EadRSeqNo, 2, 0)
                            .EadSSeqNo = QSSHPNET.VarToHPUnsignedNum(EadSSeqNo, 2, 0)
                            If EadClass IsNot Nothing Then
                                .EadClass = QSSHPNET.VBStrToHPStr(EadClass.PadRight(1), 1)
                            Else
                                .EadClass = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If EadValueFlag IsNot Nothing Then
                                .EadValueFlag = QSSHPNET.VBStrToHPStr(EadValueFlag.PadRight(1), 1)
                            Else
                                .EadValueFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The percentage uses the same 3, 4 arguments as the HP branch but
                            ' goes through the QDBI signed converter instead of VarToCOMP3.
                            .EadPctValue = QSSHPNET.VarToQDBISignedNum(EadPctValue, 3, 4)
                            If EadAbaRouting IsNot Nothing Then
                                .EadAbaRouting = QSSHPNET.VBStrToHPStr(EadAbaRouting.PadRight(10), 10)
                            Else
                                .EadAbaRouting = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If EadBankAcct IsNot Nothing Then
                                .EadBankAcct = QSSHPNET.VBStrToHPStr(EadBankAcct.PadRight(18), 18)
                            Else
                                .EadBankAcct = QSSHPNET.VBStrToHPStr(Space(18), 18)
                            End If
                            If EadUseFlag IsNot Nothing Then
                                .EadUseFlag = QSSHPNET.VBStrToHPStr(EadUseFlag.PadRight(1), 1)
                            Else
                                .EadUseFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' All date columns in both layouts go through this one converter, with
                            ' no Nothing handling written here.
                            .EadPrenoteSetupDate = QSSHPNET.VBDateToHPUnsignedNum(EadPrenoteSetupDate)
                            .EadMadeLiveDatePaid = QSSHPNET.VBDateToHPUnsignedNum(EadMadeLiveDatePaid)
                            If EadMadeLiveWrNo IsNot Nothing Then
                                .EadMadeLiveWrNo = QSSHPNET.VBStrToHPStr(EadMadeLiveWrNo.PadRight(8), 8)
                            Else
                                .EadMadeLiveWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If EadMadeLivePayName IsNot Nothing Then
                                .EadMadeLivePayName = QSSHPNET.VBStrToHPStr(EadMadeLivePayName.PadRight(6), 6)
                            Else
                                .EadMadeLivePayName = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .EadMadeLiveDate = QSSHPNET.VBDateToHPUnsignedNum(EadMadeLiveDate)
                            If EadLastUsedWrNo IsNot Nothing Then
                                .EadLastUsedWrNo = QSSHPNET.VBStrToHPStr(EadLastUsedWrNo.PadRight(8), 8)
                            Else
                                .EadLastUsedWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' The last-used amount keeps the 7, 2 arguments of the HP branch,
                            ' again through the QDBI signed converter.
                            .EadLastUsedAmount = QSSHPNET.VarToQDBISignedNum(EadLastUsedAmount, 7, 2)
                            If EadLastUsedPayName IsNot Nothing Then
                                .EadLastUsedPayName = QSSHPNET.VBStrToHPStr(EadLastUsedPayName.PadRight(6), 6)
                            Else
                                .EadLastUsedPayName = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .EadLastUsedDate = QSSHPNET.VBDateToHPUnsignedNum(EadLastUsedDate)
                            If EadAuditId IsNot Nothing Then
                                .EadAuditId = QSSHPNET.VBStrToHPStr(EadAuditId.PadRight(8), 8)
                            Else
                                .EadAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .EadAuditDate = QSSHPNET.VBDateToHPUnsignedNum(EadAuditDate)
                            .EadAuditTime = QSSHPNET.VarToHPUnsignedNum(EadAuditTime, 8, 0)
                            ' The row is built only after all columns are set, so a conversion
                            ' that throws earlier leaves ReturnStringValue unset and control goes
                            ' to the Catch.
                            ReturnStringValue = sQDBIInt.AsString()
                        End With
                    Catch excp As System.Exception
                        ' The box is modal, so the exception below reaches the caller only after
                        ' the user closes it.
                        MsgBox("Error in public AsString.  Class>PERPAY " & _
                            "and structure>EMP_ACH_DISTRIBUTION.  message>" & _
                            excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                        ' The original exception survives only as text in the message, with its
                        ' stack trace appended; it is not passed as an inner exception, so callers
                        ' can catch it only as ApplicationException.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY " & _
                            "and structure>EMP_ACH_DISTRIBUTION.  message>" & _
                            excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                    End Try
                ' This branch also serves "HP", an empty string and any unrecognised format.
                Case Else
                    Try
                        ' The HP buffer has a different column set from the QDBI one: EadDiSsn is
                        ' two wide, and EadAmtValue, EadCode and EadLastUsedDatePaid appear in
                        ' their HP positions.
                        With sHPInt
                            If EadDiSsn IsNot Nothing Then
                                ' Unlike the QDBI branch, EadDiSsn here is plain padded text of
                                ' width 2 with no zero fill.
                                .EadDiSsn = QSSHPNET.VBStrToHPStr(EadDiSsn.PadRight(2), 2)
                            Else
                                .EadDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If EadSsn IsNot Nothing Then
                                .EadSsn = QSSHPNET.VBStrToHPStr(EadSsn.PadRight(9), 9)
                            Else
                                .EadSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            If EadEmpAchSeq IsNot Nothing Then
                                .EadEmpAchSeq = QSSHPNET.VBStrToHPStr(EadEmpAchSeq.PadRight(4), 4)
                            Else
                                .EadEmpAchSeq = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If EadName IsNot Nothing Then
                                .EadName = QSSHPNET.VBStrToHPStr(EadName.PadRight(30), 30)
                            Else
                                .EadName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            .EadRSeqNo = QSSHPNET.VarToHPUnsignedNum(EadRSeqNo, 2, 0)
                            .EadSSeqNo = QSSHPNET.VarToHPUnsignedNum(EadSSeqNo, 2, 0)
                            If EadClass IsNot Nothing Then
                                .EadClass = QSSHPNET.VBStrToHPStr(EadClass.PadRight(1), 1)
                            Else
                                .EadClass = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If EadValueFlag IsNot Nothing Then
                                .EadValueFlag = QSSHPNET.VBStrToHPStr(EadValueFlag.PadRight(1), 1)
                            Else
                                .EadValueFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' HP numeric columns with decimals go through VarToCOMP3. The
                            ' percentage keeps the 3, 4 arguments and the amount columns keep 7,
                            ' 2.
                            .EadPctValue = QSSHPNET.VarToCOMP3(EadPctValue, 3, 4)
                            .EadAmtValue = QSSHPNET.VarToCOMP3(EadAmtValue, 7, 2)
                            If EadCode IsNot Nothing Then
                                ' EadCode sits between the amount and the routing number, so it
                                ' must stay in this position in the sequence for the HP row.
                                .EadCode = QSSHPNET.VBStrToHPStr(EadCode.PadRight(2), 2)
                            Else
                                .EadCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If EadAbaRouting IsNot Nothing Then
                                .EadAbaRouting = QSSHPNET.VBStrToHPStr(EadAbaRouting.PadRight(10), 10)
                            Else
                                .EadAbaRouting = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If EadBankAcct IsNot Nothing Then
                                .EadBankAcct = QSSHPNET.VBStrToHPStr(EadBankAcct.PadRight(18), 18)
                            Else
                                .EadBankAcct = QSSHPNET.VBStrToHPStr(Space(18), 18)
                            End If
                            If EadUseFlag IsNot Nothing Then
                                .EadUseFlag = QSSHPNET.VBStrToHPStr(EadUseFlag.PadRight(1), 1)
                            Else
                                .EadUseFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .EadPrenoteSetupDate = QSSHPNET.VBDateToHPUnsignedNum(EadPrenoteSetupDate)
                            .EadMadeLiveDatePaid = QSSHPNET.VBDateToHPUnsignedNum(EadMadeLiveDatePaid)
                            If EadMadeLiveWrNo IsNot Nothing Then
                                .EadMadeLiveWrNo = QSSHPNET.VBStrToHPStr(EadMadeLiveWrNo.PadRight(8), 8)
                            Else
                                .EadMadeLiveWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If EadMadeLivePayName IsNot Nothing Then
                                .EadMadeLivePayName = QSSHPNET.VBStrToHPStr(EadMadeLivePayName.PadRight(6), 6)
                            Else
                                .EadMadeLivePayName = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .EadMadeLiveDate = QSSHPNET.VBDateToHPUnsignedNum(EadMadeLiveDate)
                            If EadLastUsedWrNo IsNot Nothing Then
                                .EadLastUsedWrNo = QSSHPNET.VBStrToHPStr(EadLastUsedWrNo.PadRight(8), 8)
                            Else
                                .EadLastUsedWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .EadLastUsedAmount = QSSHPNET.VarToCOMP3(EadLastUsedAmount, 7, 2)
                            ' This date is written only in the HP layout, right after the
                            ' last-used amount.
                            .EadLastUsedDatePaid = QSSHPNET.VBDateToHPUnsignedNum(EadLastUsedDatePaid)
                            If EadLastUsedPayName IsNot Nothing Then
                                .EadLastUsedPayName = QSSHPNET.VBStrToHPStr(EadLastUsedPayName.PadRight(6), 6)
                            Else
                                .EadLastUsedPayName = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .EadLastUsedDate = QSSHPNET.VBDateToHPUnsignedNum(EadLastUsedDate)
                            If EadAuditId IsNot Nothing Then
                                .EadAuditId = QSSHPNET.VBStrToHPStr(EadAuditId.PadRight(8), 8)
                            Else
                                .EadAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .EadAuditDate = QSSHPNET.VBDateToHPUnsignedNum(EadAuditDate)
                            ' The audit time uses the same 8, 0 unsigned conversion in both
                            ' layouts.
                            .EadAuditTime = QSSHPNET.VarToHPUnsignedNum(EadAuditTime, 8, 0)
                            ' The HP buffer renders its own row. Its length and column order come
                            ' from sHPInt, not from the order of the assignments above.
                            ReturnStringValue = sHPInt.AsString()
                        End With
                    Catch excp As System.Exception
                        ' The text is the same as in the QDBI branch, so the message does not show
                        ' which layout was being built when the error happened.
                        MsgBox("Error in public AsString.  Class>PERPAY " & _
                            "and structure>EMP_ACH_DISTRIBUTION.  message>" & _
                            excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY " & _
                            "and structure>EMP_ACH_DISTRIBUTION.  message>" & _
                            excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                    End Try
            End Select
            ' The value comes from whichever buffer's AsString ran last in the chosen branch.
            Return ReturnStringValue
        End Function

    End Structure ' EMP_ACH_DISTRIBUTION structure


End Class
