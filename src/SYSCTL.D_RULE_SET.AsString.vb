' Serializes one D_RULE_SET rule-set record into a fixed-width string, in one of two record
' layouts chosen by a format code. AsString copies each field of the structure into the matching
' field of either sQDBIInt or sHPInt. Text is padded to the target width, and Nothing is replaced
' by spaces. It then returns that target's own AsString. The two layouts differ in field set and
' in widths, so each shared field's width is written twice and must be kept right in both
' branches.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class SYSCTL
    Partial Public Structure D_RULE_SET
        Implements IMasterfileRetriever

      ''' <summary>
      ''' The result is whatever sQDBIInt.AsString or sHPInt.AsString returns once all fields are
      ''' set. Any failure is reported and rethrown rather than returned as an empty or partial
      ''' string.
      ''' </summary>
      Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
        ' Normalizes the code so case and surrounding blanks do not matter; for example, " qdbi "
        ' becomes "QDBI" and selects the first layout.
        Dim lDataFormatString As String = Trim(UCase(DataFormatString))
        ' Only the exact code QDBI picks this layout; every other value, blank included, falls
        ' through to the second layout.
        If lDataFormatString = "QDBI" Then
          Try
            With sQDBIInt
              ' Each text field follows one pattern: a present value is right-padded with spaces
              ' to the field width, and Nothing becomes that many spaces, so the converter always
              ' gets at least the width. For example, McrsProg "ABC" becomes "ABC" plus five
              ' spaces for width 8. PadRight never shortens, so a value longer than its width
              ' reaches the converter at full length.
              If McrsSystemId IsNot Nothing Then
                .McrsSystemId = VBStrToHPStr(McrsSystemId.PadRight(2), 2)
              Else
                .McrsSystemId = VBStrToHPStr(Space(2), 2)
              End If
              If McrsProg IsNot Nothing Then
                .McrsProg = VBStrToHPStr(McrsProg.PadRight(8), 8)
              Else
                .McrsProg = VBStrToHPStr(Space(8), 8)
              End If
              If McrsRuleSet IsNot Nothing Then
                .McrsRuleSet = VBStrToHPStr(McrsRuleSet.PadRight(6), 6)
              Else
                .McrsRuleSet = VBStrToHPStr(Space(6), 6)
              End If
              ' In this layout the begin and end bounds are three characters wide and go through
              ' InflateString with "0" as the fill argument instead of VBStrToHPStr. The other
              ' branch stores them as two-character text.
              If McrsBeginDi IsNot Nothing Then
                .McrsBeginDi = InflateString(McrsBeginDi.PadRight(3), 3, "0", False)
              Else
                .McrsBeginDi = InflateString(Space(3), 3, "0", False)
              End If
              If McrsEndDi IsNot Nothing Then
                .McrsEndDi = InflateString(McrsEndDi.PadRight(3), 3, "0", False)
              Else
                .McrsEndDi = InflateString(Space(3), 3, "0", False)
              End If
              If McrsOutputFormat IsNot Nothing Then
                .McrsOutputFormat = VBStrToHPStr(McrsOutputFormat.PadRight(1), 1)
              Else
                .McrsOutputFormat = VBStrToHPStr(Space(1), 1)
              End If
              If McrsBanner IsNot Nothing Then
                .McrsBanner = VBStrToHPStr(McrsBanner.PadRight(1), 1)
              Else
                .McrsBanner = VBStrToHPStr(Space(1), 1)
              End If
              If McrsDuplex IsNot Nothing Then
                .McrsDuplex = VBStrToHPStr(McrsDuplex.PadRight(1), 1)
              Else
                .McrsDuplex = VBStrToHPStr(Space(1), 1)
              End If
              If McrsDiPage IsNot Nothing Then
                .McrsDiPage = VBStrToHPStr(McrsDiPage.PadRight(1), 1)
              Else
                .McrsDiPage = VBStrToHPStr(Space(1), 1)
              End If
              If McrsSeparateDi IsNot Nothing Then
                .McrsSeparateDi = VBStrToHPStr(McrsSeparateDi.PadRight(1), 1)
              Else
                .McrsSeparateDi = VBStrToHPStr(Space(1), 1)
              End If
              If McrsFlagsRfu IsNot Nothing Then
                .McrsFlagsRfu = VBStrToHPStr(McrsFlagsRfu.PadRight(5), 5)
              Else
                .McrsFlagsRfu = VBStrToHPStr(Space(5), 5)
              End If
              ' Several fields are wider in this layout than in the other: printer device is 16,
              ' user 32, group name 60 and audit id 8, against 8, 8, 8 and 4.
              If McrsPrnDev IsNot Nothing Then
                .McrsPrnDev = VBStrToHPStr(McrsPrnDev.PadRight(16), 16)
              Else
                .McrsPrnDev = VBStrToHPStr(Space(16), 16)
              End If
              If McrsPrnCopies IsNot Nothing Then
                .McrsPrnCopies = VBStrToHPStr(McrsPrnCopies.PadRight(2), 2)
              Else
                .McrsPrnCopies = VBStrToHPStr(Space(2), 2)
              End If
              If McrsPrnPri IsNot Nothing Then
                .McrsPrnPri = VBStrToHPStr(McrsPrnPri.PadRight(2), 2)
              Else
                .McrsPrnPri = VBStrToHPStr(Space(2), 2)
              End If
              If McrsPrnFile IsNot Nothing Then
                .McrsPrnFile = VBStrToHPStr(McrsPrnFile.PadRight(8), 8)
              Else
                .McrsPrnFile = VBStrToHPStr(Space(8), 8)
              End If
              If McrsPrnEnv IsNot Nothing Then
                .McrsPrnEnv = VBStrToHPStr(McrsPrnEnv.PadRight(30), 30)
              Else
                .McrsPrnEnv = VBStrToHPStr(Space(30), 30)
              End If
              If McrsPrnForms IsNot Nothing Then
                .McrsPrnForms = VBStrToHPStr(McrsPrnForms.PadRight(30), 30)
              Else
                .McrsPrnForms = VBStrToHPStr(Space(30), 30)
              End If
              If McrsBannerName IsNot Nothing Then
                .McrsBannerName = VBStrToHPStr(McrsBannerName.PadRight(8), 8)
              Else
                .McrsBannerName = VBStrToHPStr(Space(8), 8)
              End If
              If McrsUser IsNot Nothing Then
                .McrsUser = VBStrToHPStr(McrsUser.PadRight(32), 32)
              Else
                .McrsUser = VBStrToHPStr(Space(32), 32)
              End If
              If McrsGroupName IsNot Nothing Then
                .McrsGroupName = VBStrToHPStr(McrsGroupName.PadRight(60), 60)
              Else
                .McrsGroupName = VBStrToHPStr(Space(60), 60)
              End If
              If McrsAuditId IsNot Nothing Then
                .McrsAuditId = VBStrToHPStr(McrsAuditId.PadRight(8), 8)
              Else
                .McrsAuditId = VBStrToHPStr(Space(8), 8)
              End If
              ' Date and time are not text, so they skip the Nothing-to-spaces pattern and go
              ' through the unsigned-number converters. The time is passed with the arguments 8
              ' and 0.
              .McrsAuditDate = VBDateToHPUnsignedNum(McrsAuditDate)
              .McrsAuditTime = VarToHPUnsignedNum(McrsAuditTime, 8, 0)
              ' This is read only after every field above is assigned, so the string reflects this
              ' call's values for all of them.
              AsString = sQDBIInt.AsString
            End With
          Catch ex As Exception
            ' MsgBox shows a dialog before the rethrow. The new ApplicationException carries the
            ' original message and stack trace as text only, not the original exception object.
            MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_RULE_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_RULE_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          End Try
        Else
          ' The second layout is used for any code other than QDBI. It follows the same pattern
          ' but adds McrsSysId, McrsSysId1, McrsSysId2, McrsRuleSet2, McrsProgName and McrsAcct,
          ' none of which the QDBI branch writes.
          Try
            With sHPInt
              If McrsSystemId IsNot Nothing Then
                .McrsSystemId = VBStrToHPStr(McrsSystemId.PadRight(2), 2)
              Else
                .McrsSystemId = VBStrToHPStr(Space(2), 2)
              End If
              If McrsSysId IsNot Nothing Then
                .McrsSysId = VBStrToHPStr(McrsSysId.PadRight(2), 2)
              Else
                .McrsSysId = VBStrToHPStr(Space(2), 2)
              End If
              If McrsProg IsNot Nothing Then
                .McrsProg = VBStrToHPStr(McrsProg.PadRight(8), 8)
              Else
                .McrsProg = VBStrToHPStr(Space(8), 8)
              End If
              If McrsSysId1 IsNot Nothing Then
                .McrsSysId1 = VBStrToHPStr(McrsSysId1.PadRight(2), 2)
              Else
                .McrsSysId1 = VBStrToHPStr(Space(2), 2)
              End If
              If McrsRuleSet IsNot Nothing Then
                .McrsRuleSet = VBStrToHPStr(McrsRuleSet.PadRight(6), 6)
              Else
                .McrsRuleSet = VBStrToHPStr(Space(6), 6)
              End If
              If McrsSysId2 IsNot Nothing Then
                .McrsSysId2 = VBStrToHPStr(McrsSysId2.PadRight(2), 2)
              Else
                .McrsSysId2 = VBStrToHPStr(Space(2), 2)
              End If
              If McrsRuleSet2 IsNot Nothing Then
                .McrsRuleSet2 = VBStrToHPStr(McrsRuleSet2.PadRight(6), 6)
              Else
                .McrsRuleSet2 = VBStrToHPStr(Space(6), 6)
              End If
              If McrsProgName IsNot Nothing Then
                .McrsProgName = VBStrToHPStr(McrsProgName.PadRight(8), 8)
              Else
                .McrsProgName = VBStrToHPStr(Space(8), 8)
              End If
              ' Here the begin and end bounds are two-character text converted with VBStrToHPStr,
              ' not the three-character InflateString form of the QDBI branch. PadRight(2) does
              ' not cut a longer value.
              If McrsBeginDi IsNot Nothing Then
                .McrsBeginDi = VBStrToHPStr(McrsBeginDi.PadRight(2), 2)
              Else
                .McrsBeginDi = VBStrToHPStr(Space(2), 2)
              End If
              If McrsEndDi IsNot Nothing Then
                .McrsEndDi = VBStrToHPStr(McrsEndDi.PadRight(2), 2)
              Else
                .McrsEndDi = VBStrToHPStr(Space(2), 2)
              End If
              If McrsOutputFormat IsNot Nothing Then
                .McrsOutputFormat = VBStrToHPStr(McrsOutputFormat.PadRight(1), 1)
              Else
                .McrsOutputFormat = VBStrToHPStr(Space(1), 1)
              End If
              If McrsBanner IsNot Nothing Then
                .McrsBanner = VBStrToHPStr(McrsBanner.PadRight(1), 1)
              Else
                .McrsBanner = VBStrToHPStr(Space(1), 1)
              End If
              If McrsDuplex IsNot Nothing Then
                .McrsDuplex = VBStrToHPStr(McrsDuplex.PadRight(1), 1)
              Else
                .McrsDuplex = VBStrToHPStr(Space(1), 1)
              End If
              If McrsDiPage IsNot Nothing Then
                .McrsDiPage = VBStrToHPStr(McrsDiPage.PadRight(1), 1)
              Else
                .McrsDiPage = VBStrToHPStr(Space(1), 1)
              End If
              If McrsSeparateDi IsNot Nothing Then
                .McrsSeparateDi = VBStrToHPStr(McrsSeparateDi.PadRight(1), 1)
              Else
                .McrsSeparateDi = VBStrToHPStr(Space(1), 1)
              End If
              If McrsFlagsRfu IsNot Nothing Then
                .McrsFlagsRfu = VBStrToHPStr(McrsFlagsRfu.PadRight(5), 5)
              Else
                .McrsFlagsRfu = VBStrToHPStr(Space(5), 5)
              End If
              ' Printer device is 8 wide here, against 16 in the QDBI layout.
              If McrsPrnDev IsNot Nothing Then
                .McrsPrnDev = VBStrToHPStr(McrsPrnDev.PadRight(8), 8)
              Else
                .McrsPrnDev = VBStrToHPStr(Space(8), 8)
              End If
              If McrsPrnCopies IsNot Nothing Then
                .McrsPrnCopies = VBStrToHPStr(McrsPrnCopies.PadRight(2), 2)
              Else
                .McrsPrnCopies = VBStrToHPStr(Space(2), 2)
              End If
              If McrsPrnPri IsNot Nothing Then
                .McrsPrnPri = VBStrToHPStr(McrsPrnPri.PadRight(2), 2)
              Else
                .McrsPrnPri = VBStrToHPStr(Space(2), 2)
              End If
              If McrsPrnFile IsNot Nothing Then
                .McrsPrnFile = VBStrToHPStr(McrsPrnFile.PadRight(8), 8)
              Else
                .McrsPrnFile = VBStrToHPStr(Space(8), 8)
              End If
              If McrsPrnEnv IsNot Nothing Then
                .McrsPrnEnv = VBStrToHPStr(McrsPrnEnv.PadRight(30), 30)
              Else
                .McrsPrnEnv = VBStrToHPStr(Space(30), 30)
              End If
              If McrsPrnForms IsNot Nothing Then
                .McrsPrnForms = VBStrToHPStr(McrsPrnForms.PadRight(30), 30)
              Else
                .McrsPrnForms = VBStrToHPStr(Space(30), 30)
              End If
              If McrsBannerName IsNot Nothing Then
                .McrsBannerName = VBStrToHPStr(McrsBannerName.PadRight(8), 8)
              Else
                .McrsBannerName = VBStrToHPStr(Space(8), 8)
              End If
              ' McrsUser is 8 wide here, against 32 in the QDBI layout.
              If McrsUser IsNot Nothing Then
                .McrsUser = VBStrToHPStr(McrsUser.PadRight(8), 8)
              Else
                .McrsUser = VBStrToHPStr(Space(8), 8)
              End If
              ' McrsAcct exists only in this layout and, like McrsUser and McrsGroupName here, is
              ' 8 characters wide.
              If McrsAcct IsNot Nothing Then
                .McrsAcct = VBStrToHPStr(McrsAcct.PadRight(8), 8)
              Else
                .McrsAcct = VBStrToHPStr(Space(8), 8)
              End If
              If McrsGroupName IsNot Nothing Then
                .McrsGroupName = VBStrToHPStr(McrsGroupName.PadRight(8), 8)
              Else
                .McrsGroupName = VBStrToHPStr(Space(8), 8)
              End If
              ' Audit id is 4 wide here, half its width in the QDBI layout.
              If McrsAuditId IsNot Nothing Then
                .McrsAuditId = VBStrToHPStr(McrsAuditId.PadRight(4), 4)
              Else
                .McrsAuditId = VBStrToHPStr(Space(4), 4)
              End If
              ' In this layout, date and time use the COMP converters instead of the
              ' unsigned-number ones. The time keeps the same 8 and 0 arguments, and neither value
              ' is checked for Nothing first.
              .McrsAuditDate = VBDateToCOMP(McrsAuditDate)
              .McrsAuditTime = VarToCOMP(McrsAuditTime, 8, 0)
              ' As in the first branch, the result is taken from sHPInt only after every field has
              ' been set.
              AsString = sHPInt.AsString
            End With
          Catch ex As Exception
            ' This is the same report-and-rethrow as the QDBI branch, with an identical message,
            ' so the text alone does not show which layout was being built when it failed.
            MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_RULE_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_RULE_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          End Try
        End If
      End Function
    End Structure
End Class
