' Converts the values held in a D_UT_RET_DETAIL structure into one fixed-layout string, choosing
' between two layouts by the format name the caller passes. The "QDBI" layout is built in the
' sQDBIInt member and every other format name uses the sHPInt member. Each branch copies the
' structure's fields into that member one at a time through QSSHPNET conversion helpers, then
' returns the member's own AsString. Text fields are padded with spaces to their width, and null
' text becomes an all-space field, so a missing value still fills its slot. Both branches turn any
' failure into a message box followed by an ApplicationException.
Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS

  Partial Public Structure D_UT_RET_DETAIL
    Implements TELTANORNetBase.IMasterfileRetriever

    ''' <summary>
    ''' Implements the retriever interface. The helper member is written in place, so it keeps the
    ''' last converted values after the call returns.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
      ' Upper-casing and trimming make the check ignore case and surrounding spaces. " qdbi " and
      ' "QDBI" both select the first layout, while "", "HP" or any other text falls to the Else
      ' branch.
      Dim dfs As String = Trim(UCase(DataFormatString))

      If dfs = "QDBI" Then
        Try
          ' The With block writes straight into this structure instance's sQDBIInt member. A copy
          ' of the structure carries its own member.
          With sQDBIInt
            ' Every text field below follows this pattern: a non-null value is padded with
            ' PadRight to the field width and passed with that same width, and a null is replaced
            ' by Space(width). For example, UtrdSsn "12345" becomes "12345    " before the
            ' nine-position numeric conversion. PadRight never shortens a longer value, so any cut
            ' is left to the helper.
            If Not UtrdSsn Is Nothing Then
              .UtrdSsn = QSSHPNET.VarToHPUnsignedNum(UtrdSsn.PadRight(9), 9, 0)
            Else
              .UtrdSsn = QSSHPNET.VarToHPUnsignedNum(Space(9), 9, 0)
            End If
            ' Years in this layout are four positions wide. They go through VBStrToQDBIYear with
            ' the "XXXX" argument instead of the plain string helper used by the other text
            ' fields.
            If Not UtrdRepYear Is Nothing Then
              .UtrdRepYear = QSSHPNET.VBStrToQDBIYear(UtrdRepYear.PadRight(4), "XXXX")
            Else
              .UtrdRepYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
            End If
            If Not UtrdRepMonth Is Nothing Then
              .UtrdRepMonth = QSSHPNET.VBStrToHPStr(UtrdRepMonth.PadRight(2), 2)
            Else
              .UtrdRepMonth = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If Not UtrdWrNo Is Nothing Then
              .UtrdWrNo = QSSHPNET.VBStrToHPStr(UtrdWrNo.PadRight(8), 8)
            Else
              .UtrdWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
            End If
            ' Only this field uses InflateString, with width 3, fill "0" and False as arguments.
            ' As elsewhere, a null first becomes three spaces.
            If Not UtrdDiNo Is Nothing Then
              .UtrdDiNo = QSSHPNET.InflateString(UtrdDiNo.PadRight(3), 3, "0", False)
            Else
              .UtrdDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
            End If
            ' UtrdSeqNo and the other numeric fields (amounts, audit date and time) are passed
            ' straight through with no null check, so each conversion helper receives whatever
            ' value the field holds.
            .UtrdSeqNo = QSSHPNET.VarToHPUnsignedNum(UtrdSeqNo, 4, 0)
            If Not UtrdRetAcctCode Is Nothing Then
              .UtrdRetAcctCode = QSSHPNET.VBStrToHPStr(UtrdRetAcctCode.PadRight(2), 2)
            Else
              .UtrdRetAcctCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If Not UtrdServMonth Is Nothing Then
              .UtrdServMonth = QSSHPNET.VBStrToHPStr(UtrdServMonth.PadRight(2), 2)
            Else
              .UtrdServMonth = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If Not UtrdServYear Is Nothing Then
              .UtrdServYear = QSSHPNET.VBStrToQDBIYear(UtrdServYear.PadRight(4), "XXXX")
            Else
              .UtrdServYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
            End If
            If Not UtrdRetPayCode Is Nothing Then
              .UtrdRetPayCode = QSSHPNET.VBStrToHPStr(UtrdRetPayCode.PadRight(2), 2)
            Else
              .UtrdRetPayCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            ' Every amount in this layout uses VarToQDBISignedNum with the same 5, 2 arguments.
            ' The sequence number and audit time use the unsigned helper instead.
            .UtrdPayGross = QSSHPNET.VarToQDBISignedNum(UtrdPayGross, 5, 2)
            .UtrdAdjGross = QSSHPNET.VarToQDBISignedNum(UtrdAdjGross, 5, 2)
            .UtrdTaxGross = QSSHPNET.VarToQDBISignedNum(UtrdTaxGross, 5, 2)
            If Not UtrdRetContCode Is Nothing Then
              .UtrdRetContCode = QSSHPNET.VBStrToHPStr(UtrdRetContCode.PadRight(2), 2)
            Else
              .UtrdRetContCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            .UtrdRetContAmt = QSSHPNET.VarToQDBISignedNum(UtrdRetContAmt, 5, 2)
            .UtrdBoContAmt = QSSHPNET.VarToQDBISignedNum(UtrdBoContAmt, 5, 2)
            .UtrdRetTsAmt = QSSHPNET.VarToQDBISignedNum(UtrdRetTsAmt, 5, 2)
            .UtrdRate = QSSHPNET.VarToQDBISignedNum(UtrdRate, 5, 2)
            .UtrdUnits = QSSHPNET.VarToQDBISignedNum(UtrdUnits, 5, 2)
            If Not UtrdRetSystem Is Nothing Then
              .UtrdRetSystem = QSSHPNET.VBStrToHPStr(UtrdRetSystem.PadRight(2), 2)
            Else
              .UtrdRetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If Not UtrdVdNo Is Nothing Then
              .UtrdVdNo = QSSHPNET.VBStrToHPStr(UtrdVdNo.PadRight(4), 4)
            Else
              .UtrdVdNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
            End If
            If Not UtrdFund Is Nothing Then
              .UtrdFund = QSSHPNET.VBStrToHPStr(UtrdFund.PadRight(4), 4)
            Else
              .UtrdFund = QSSHPNET.VBStrToHPStr(Space(4), 4)
            End If
            If Not UtrdExemptFlag Is Nothing Then
              .UtrdExemptFlag = QSSHPNET.VBStrToHPStr(UtrdExemptFlag.PadRight(1), 1)
            Else
              .UtrdExemptFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
            End If
            If Not UtrdOther401k Is Nothing Then
              .UtrdOther401k = QSSHPNET.VBStrToHPStr(UtrdOther401k.PadRight(1), 1)
            Else
              .UtrdOther401k = QSSHPNET.VBStrToHPStr(Space(1), 1)
            End If
            If Not UtrdUsrsType Is Nothing Then
              .UtrdUsrsType = QSSHPNET.VBStrToHPStr(UtrdUsrsType.PadRight(1), 1)
            Else
              .UtrdUsrsType = QSSHPNET.VBStrToHPStr(Space(1), 1)
            End If
            If Not UtrdEeTs Is Nothing Then
              .UtrdEeTs = QSSHPNET.VBStrToHPStr(UtrdEeTs.PadRight(1), 1)
            Else
              .UtrdEeTs = QSSHPNET.VBStrToHPStr(Space(1), 1)
            End If
            ' The audit id is eight positions wide here but four in the Else layout.
            If Not UtrdAuditId Is Nothing Then
              .UtrdAuditId = QSSHPNET.VBStrToHPStr(UtrdAuditId.PadRight(8), 8)
            Else
              .UtrdAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
            End If
            .UtrdAuditDate = QSSHPNET.VBDateToHPUnsignedNum(UtrdAuditDate)
            .UtrdAuditTime = QSSHPNET.VarToHPUnsignedNum(UtrdAuditTime, 8, 0)
            ' The filled member produces the output string. The Return sits inside the Try, so a
            ' failure inside that AsString is also caught below.
            Return sQDBIInt.AsString
          End With
        Catch ex As Exception
          ' The message box waits for the user before the exception is raised. Its text includes
          ' the original message and stack trace.
          MsgBox("Error in public AsString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          ' The new ApplicationException carries only the text, because the original exception is
          ' not attached as InnerException. Callers therefore see ApplicationException whatever
          ' the underlying exception type was.
          Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      Else
        Try
          ' In the Else layout, fields are filled into sHPInt, which has fields the QDBI layout
          ' lacks (UtrdSsn0, UtrdSsn02, UtrdSsn2). All text goes through VBStrToHPStr, including
          ' UtrdSsn, which stays a nine-position string here instead of becoming a number.
          With sHPInt
            If Not UtrdSsn0 Is Nothing Then
              .UtrdSsn0 = QSSHPNET.VBStrToHPStr(UtrdSsn0.PadRight(1), 1)
            Else
              .UtrdSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1)
            End If
            If Not UtrdSsn Is Nothing Then
              .UtrdSsn = QSSHPNET.VBStrToHPStr(UtrdSsn.PadRight(9), 9)
            Else
              .UtrdSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
            End If
            If Not UtrdSsn02 Is Nothing Then
              .UtrdSsn02 = QSSHPNET.VBStrToHPStr(UtrdSsn02.PadRight(1), 1)
            Else
              .UtrdSsn02 = QSSHPNET.VBStrToHPStr(Space(1), 1)
            End If
            ' UtrdSsn02 and UtrdSsn2 mirror the UtrdSsn0/UtrdSsn pair and are padded the same way,
            ' so nulls give one and nine spaces.
            If Not UtrdSsn2 Is Nothing Then
              .UtrdSsn2 = QSSHPNET.VBStrToHPStr(UtrdSsn2.PadRight(9), 9)
            Else
              .UtrdSsn2 = QSSHPNET.VBStrToHPStr(Space(9), 9)
            End If
            ' Years here have width 2, so a null year becomes "  " and "7" becomes "7 ". A value
            ' longer than two characters is passed unshortened for the helper to handle.
            If Not UtrdRepYear Is Nothing Then
              .UtrdRepYear = QSSHPNET.VBStrToHPStr(UtrdRepYear.PadRight(2), 2)
            Else
              .UtrdRepYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If Not UtrdRepMonth Is Nothing Then
              .UtrdRepMonth = QSSHPNET.VBStrToHPStr(UtrdRepMonth.PadRight(2), 2)
            Else
              .UtrdRepMonth = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If Not UtrdWrNo Is Nothing Then
              .UtrdWrNo = QSSHPNET.VBStrToHPStr(UtrdWrNo.PadRight(8), 8)
            Else
              .UtrdWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
            End If
            ' UtrdDiNo is a plain two-position string here, not zero-inflated to three positions
            ' as in the QDBI layout.
            If Not UtrdDiNo Is Nothing Then
              .UtrdDiNo = QSSHPNET.VBStrToHPStr(UtrdDiNo.PadRight(2), 2)
            Else
              .UtrdDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            ' The sequence number and audit time use VarToCOMP here, with the same 4, 0 and 8, 0
            ' arguments the QDBI layout gives its unsigned helper.
            .UtrdSeqNo = QSSHPNET.VarToCOMP(UtrdSeqNo, 4, 0)
            If Not UtrdRetAcctCode Is Nothing Then
              .UtrdRetAcctCode = QSSHPNET.VBStrToHPStr(UtrdRetAcctCode.PadRight(2), 2)
            Else
              .UtrdRetAcctCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If Not UtrdServMonth Is Nothing Then
              .UtrdServMonth = QSSHPNET.VBStrToHPStr(UtrdServMonth.PadRight(2), 2)
            Else
              .UtrdServMonth = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If Not UtrdServYear Is Nothing Then
              .UtrdServYear = QSSHPNET.VBStrToHPStr(UtrdServYear.PadRight(2), 2)
            Else
              .UtrdServYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If Not UtrdRetPayCode Is Nothing Then
              .UtrdRetPayCode = QSSHPNET.VBStrToHPStr(UtrdRetPayCode.PadRight(2), 2)
            Else
              .UtrdRetPayCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            ' All amounts use VarToCOMP3 with 5, 2, the same arguments the QDBI branch gives its
            ' signed helper. For these fields, only the conversion helper differs between the two
            ' layouts.
            .UtrdPayGross = QSSHPNET.VarToCOMP3(UtrdPayGross, 5, 2)
            .UtrdAdjGross = QSSHPNET.VarToCOMP3(UtrdAdjGross, 5, 2)
            .UtrdTaxGross = QSSHPNET.VarToCOMP3(UtrdTaxGross, 5, 2)
            If Not UtrdRetContCode Is Nothing Then
              .UtrdRetContCode = QSSHPNET.VBStrToHPStr(UtrdRetContCode.PadRight(2), 2)
            Else
              .UtrdRetContCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            .UtrdRetContAmt = QSSHPNET.VarToCOMP3(UtrdRetContAmt, 5, 2)
            .UtrdBoContAmt = QSSHPNET.VarToCOMP3(UtrdBoContAmt, 5, 2)
            .UtrdRetTsAmt = QSSHPNET.VarToCOMP3(UtrdRetTsAmt, 5, 2)
            .UtrdRate = QSSHPNET.VarToCOMP3(UtrdRate, 5, 2)
            .UtrdUnits = QSSHPNET.VarToCOMP3(UtrdUnits, 5, 2)
            If Not UtrdRetSystem Is Nothing Then
              .UtrdRetSystem = QSSHPNET.VBStrToHPStr(UtrdRetSystem.PadRight(2), 2)
            Else
              .UtrdRetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2)
            End If
            If Not UtrdVdNo Is Nothing Then
              .UtrdVdNo = QSSHPNET.VBStrToHPStr(UtrdVdNo.PadRight(4), 4)
            Else
              .UtrdVdNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
            End If
            If Not UtrdFund Is Nothing Then
              .UtrdFund = QSSHPNET.VBStrToHPStr(UtrdFund.PadRight(4), 4)
            Else
              .UtrdFund = QSSHPNET.VBStrToHPStr(Space(4), 4)
            End If
            If Not UtrdExemptFlag Is Nothing Then
              .UtrdExemptFlag = QSSHPNET.VBStrToHPStr(UtrdExemptFlag.PadRight(1), 1)
            Else
              .UtrdExemptFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
            End If
            If Not UtrdOther401k Is Nothing Then
              .UtrdOther401k = QSSHPNET.VBStrToHPStr(UtrdOther401k.PadRight(1), 1)
            Else
              .UtrdOther401k = QSSHPNET.VBStrToHPStr(Space(1), 1)
            End If
            If Not UtrdUsrsType Is Nothing Then
              .UtrdUsrsType = QSSHPNET.VBStrToHPStr(UtrdUsrsType.PadRight(1), 1)
            Else
              .UtrdUsrsType = QSSHPNET.VBStrToHPStr(Space(1), 1)
            End If
            If Not UtrdEeTs Is Nothing Then
              .UtrdEeTs = QSSHPNET.VBStrToHPStr(UtrdEeTs.PadRight(1), 1)
            Else
              .UtrdEeTs = QSSHPNET.VBStrToHPStr(Space(1), 1)
            End If
            If Not UtrdAuditId Is Nothing Then
              .UtrdAuditId = QSSHPNET.VBStrToHPStr(UtrdAuditId.PadRight(4), 4)
            Else
              .UtrdAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
            End If
            ' The audit date goes through VBDateToCOMP, the counterpart of VBDateToHPUnsignedNum
            ' in the QDBI branch. Like the other numbers, it gets no null handling.
            .UtrdAuditDate = QSSHPNET.VBDateToCOMP(UtrdAuditDate)
            .UtrdAuditTime = QSSHPNET.VarToCOMP(UtrdAuditTime, 8, 0)
            ' As in the QDBI branch, the Return is inside the Try, so errors from sHPInt.AsString
            ' reach the handler.
            Return sHPInt.AsString
          End With
        Catch ex As Exception
          ' Failures are handled the same way as in the QDBI branch: a message box, then an
          ' ApplicationException with identical text. The text alone does not show which layout
          ' failed.
          MsgBox("Error in public AsString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End If
    End Function

  End Structure

End Class
