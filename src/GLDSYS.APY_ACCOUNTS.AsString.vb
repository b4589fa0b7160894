' Builds a fixed-width record string from this structure's fields in one of two layouts, chosen by
' the format argument. "QDBI" fills the sQDBIInt structure, and every other value fills sHPInt.
' Each string field is right-padded with spaces, or replaced by spaces when Nothing, and then
' handed to a QSSHPNET helper with its field width. Dates and numbers go through QSSHPNET
' conversion helpers, which differ between the two layouts. The filled structure's own AsString
' produces the result. Any failure is shown in a message box and then rethrown as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

  Partial Public Structure APY_ACCOUNTS
    Implements TELTANORNetBase.IMasterfileRetriever
    ''' <summary>
    ''' Implements IMasterfileRetriever.AsString. The structure's fields are copied into sQDBIInt or
    ''' sHPInt, so whichever one is used keeps the values from the last call. The two layouts differ
    ''' in field widths, converters and field set, so a change to one field usually needs matching
    ''' edits in both branches.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString

      ' Trimming and upper-casing make the match ignore case and surrounding blanks. For example,
      ' " qdbi " selects the QDBI layout, while an empty string or any other text falls through to
      ' Case Else.
      Select Case Trim(UCase(DataFormatString))

        Case Is = "QDBI"
          Try
            With sQDBIInt
              If WrNo IsNot Nothing Then
                ' PadRight only lengthens a string and never shortens it. "AB" becomes "AB" plus
                ' six spaces, but a 10-character value stays 10 characters, so any cut to 8 is
                ' left to VBStrToHPStr.
                .WrNo = QSSHPNET.VBStrToHPStr((WrNo.PadRight(8)), 8)
              Else
                ' Calling PadRight on Nothing would throw. A null field is therefore sent as a
                ' full run of spaces of the field's width, a pattern every string field below
                ' repeats.
                .WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
              End If

              If DiNo IsNot Nothing Then
                ' Unlike the other string fields, DiNo goes through InflateString with "0" as its
                ' fill argument and a width of 3. The HP layout stores the same field as 2
                ' characters through VBStrToHPStr.
                .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False)
              Else
                .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
              End If

              If YrNo IsNot Nothing Then
                ' The year is 4 characters here and is converted by VBStrToQDBIYear with the
                ' "XXXX" argument. The HP layout keeps it as a plain 2-character string.
                .YrNo = QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
              Else
                .YrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
              End If

              ' Date fields are passed to the converter without a Nothing check, unlike the string
              ' fields. This layout uses VBDateToHPUnsignedNum, while the HP layout uses
              ' VBDateToCOMP for the same dates.
              .DatePaid = QSSHPNET.VBDateToHPUnsignedNum(DatePaid)

              If VeNo IsNot Nothing Then
                .VeNo = QSSHPNET.VBStrToHPStr((VeNo.PadRight(6)), 6)
              Else
                .VeNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
              End If

              If VeName IsNot Nothing Then
                .VeName = QSSHPNET.VBStrToHPStr((VeName.PadRight(30)), 30)
              Else
                .VeName = QSSHPNET.VBStrToHPStr(Space(30), 30)
              End If

              If RefType IsNot Nothing Then
                .RefType = QSSHPNET.VBStrToHPStr((RefType.PadRight(2)), 2)
              Else
                .RefType = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              If RefNo IsNot Nothing Then
                .RefNo = QSSHPNET.VBStrToHPStr((RefNo.PadRight(6)), 6)
              Else
                .RefNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
              End If

              If Acctclass IsNot Nothing Then
                ' Acctclass is 50 characters wide in this layout but 40 in the HP layout.
                .Acctclass = QSSHPNET.VBStrToHPStr((Acctclass.PadRight(50)), 50)
              Else
                .Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
              End If

              ' Amount keeps the same 13 and 2 arguments in both layouts. Only the converter
              ' changes, to VarToCOMP3 in the HP branch.
              .Amount = QSSHPNET.VarToQDBISignedNum(Amount, 13, 2)

              If LiabFlag IsNot Nothing Then
                .LiabFlag = QSSHPNET.VBStrToHPStr((LiabFlag.PadRight(1)), 1)
              Else
                .LiabFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
              End If

              If UtFlag IsNot Nothing Then
                .UtFlag = QSSHPNET.VBStrToHPStr((UtFlag.PadRight(1)), 1)
              Else
                .UtFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
              End If

              If InvNo IsNot Nothing Then
                .InvNo = QSSHPNET.VBStrToHPStr((InvNo.PadRight(30)), 30)
              Else
                .InvNo = QSSHPNET.VBStrToHPStr(Space(30), 30)
              End If

              If Aa1099Flag IsNot Nothing Then
                .Aa1099Flag = QSSHPNET.VBStrToHPStr((Aa1099Flag.PadRight(2)), 2)
              Else
                .Aa1099Flag = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              ' DiscountPct is converted here with arguments 2 and 2. The HP branch uses VarToCOMP
              ' with 0 and 2 instead.
              .DiscountPct = QSSHPNET.VarToQDBISignedNum(DiscountPct, 2, 2)

              If OverrideTrans IsNot Nothing Then
                .OverrideTrans = QSSHPNET.VBStrToHPStr((OverrideTrans.PadRight(1)), 1)
              Else
                .OverrideTrans = QSSHPNET.VBStrToHPStr(Space(1), 1)
              End If

              If Velposted IsNot Nothing Then
                .Velposted = QSSHPNET.VBStrToHPStr((Velposted.PadRight(1)), 1)
              Else
                .Velposted = QSSHPNET.VBStrToHPStr(Space(1), 1)
              End If

              If DiscountFlag IsNot Nothing Then
                .DiscountFlag = QSSHPNET.VBStrToHPStr((DiscountFlag.PadRight(1)), 1)
              Else
                .DiscountFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
              End If

              If Filler IsNot Nothing Then
                .Filler = QSSHPNET.VBStrToHPStr((Filler.PadRight(1)), 1)
              Else
                .Filler = QSSHPNET.VBStrToHPStr(Space(1), 1)
              End If

              .RcTransDate = QSSHPNET.VBDateToHPUnsignedNum(RcTransDate)

              If RcVendorDesc IsNot Nothing Then
                .RcVendorDesc = QSSHPNET.VBStrToHPStr((RcVendorDesc.PadRight(30)), 30)
              Else
                .RcVendorDesc = QSSHPNET.VBStrToHPStr(Space(30), 30)
              End If

              If RcVeNo IsNot Nothing Then
                .RcVeNo = QSSHPNET.VBStrToHPStr((RcVeNo.PadRight(6)), 6)
              Else
                .RcVeNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
              End If

              If RcObNo IsNot Nothing Then
                .RcObNo = QSSHPNET.VBStrToHPStr((RcObNo.PadRight(8)), 8)
              Else
                .RcObNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
              End If

              If RcCheckNo IsNot Nothing Then
                .RcCheckNo = QSSHPNET.VBStrToHPStr((RcCheckNo.PadRight(8)), 8)
              Else
                .RcCheckNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
              End If

              ' This layout has no ViDi, ViVe or ViInv fields. Those three are written only in the
              ' HP branch.
              .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)

              ' AuditId is 8 characters here and 4 in the HP layout, so the same value may be
              ' treated differently by each layout.
              If AuditId IsNot Nothing Then
                .AuditId = QSSHPNET.VBStrToHPStr((AuditId.PadRight(8)), 8)
              Else
                .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
              End If

              ' AuditTime uses the same 8 and 0 arguments as in the HP branch but a different
              ' converter, VarToHPUnsignedNum instead of VarToCOMP.
              .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)

              ' Assigning to the function name sets the return value. It must come after every
              ' field has been set, because the text is read from sQDBIInt's own AsString.
              AsString = sQDBIInt.AsString()
            End With
          Catch ex As Exception
            ' MsgBox blocks until the user dismisses it, and only then is the exception rethrown.
            ' The caller sees the original message and stack trace only as text inside the new
            ' ApplicationException's message.
            MsgBox("Error in public AsString.  Class>GLDSYS and structure>APY_ACCOUNTS." + "  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>APY_ACCOUNTS." + "  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          End Try

        Case Else
          Try
            ' The default layout, reached for any format other than "QDBI". It fills sHPInt with
            ' the same kind of padded-or-blank string conversions but different widths and
            ' converters.
            With sHPInt
              If WrNo IsNot Nothing Then
                .WrNo = QSSHPNET.VBStrToHPStr((WrNo.PadRight(8)), 8)
              Else
                .WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
              End If

              If DiNo IsNot Nothing Then
                ' DiNo is 2 characters here and uses the plain string converter, not InflateString
                ' as in the QDBI branch.
                .DiNo = QSSHPNET.VBStrToHPStr((DiNo.PadRight(2)), 2)
              Else
                .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              ' YrNo is cut to a 2-character width here instead of the 4-character year
              ' conversion. For example, "2024" is passed to VBStrToHPStr with width 2.
              If YrNo IsNot Nothing Then
                .YrNo = QSSHPNET.VBStrToHPStr((YrNo.PadRight(2)), 2)
              Else
                .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              ' Dates in this layout go through VBDateToCOMP, again without a Nothing check.
              .DatePaid = QSSHPNET.VBDateToCOMP(DatePaid)

              If VeNo IsNot Nothing Then
                .VeNo = QSSHPNET.VBStrToHPStr((VeNo.PadRight(6)), 6)
              Else
                .VeNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
              End If

              If VeName IsNot Nothing Then
                .VeName = QSSHPNET.VBStrToHPStr((VeName.PadRight(30)), 30)
              Else
                .VeName = QSSHPNET.VBStrToHPStr(Space(30), 30)
              End If

              If RefType IsNot Nothing Then
                .RefType = QSSHPNET.VBStrToHPStr((RefType.PadRight(2)), 2)
              Else
                .RefType = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              If RefNo IsNot Nothing Then
                .RefNo = QSSHPNET.VBStrToHPStr((RefNo.PadRight(6)), 6)
              Else
                .RefNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
              End If

              If Acctclass IsNot Nothing Then
                .Acctclass = QSSHPNET.VBStrToHPStr((Acctclass.PadRight(40)), 40)
              Else
                .Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
              End If

              ' The amount is converted with VarToCOMP3. Every other numeric field in this branch
              ' uses VarToCOMP.
              .Amount = QSSHPNET.VarToCOMP3(Amount, 13, 2)

              If LiabFlag IsNot Nothing Then
                .LiabFlag = QSSHPNET.VBStrToHPStr((LiabFlag.PadRight(1)), 1)
              Else
                .LiabFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
              End If

              If UtFlag IsNot Nothing Then
                .UtFlag = QSSHPNET.VBStrToHPStr((UtFlag.PadRight(1)), 1)
              Else
                .UtFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
              End If

              If InvNo IsNot Nothing Then
                .InvNo = QSSHPNET.VBStrToHPStr((InvNo.PadRight(30)), 30)
              Else
                .InvNo = QSSHPNET.VBStrToHPStr(Space(30), 30)
              End If

              If Aa1099Flag IsNot Nothing Then
                .Aa1099Flag = QSSHPNET.VBStrToHPStr((Aa1099Flag.PadRight(2)), 2)
              Else
                .Aa1099Flag = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              .DiscountPct = QSSHPNET.VarToCOMP(DiscountPct, 0, 2)

              If OverrideTrans IsNot Nothing Then
                .OverrideTrans = QSSHPNET.VBStrToHPStr((OverrideTrans.PadRight(1)), 1)
              Else
                .OverrideTrans = QSSHPNET.VBStrToHPStr(Space(1), 1)
              End If

              If Velposted IsNot Nothing Then
                .Velposted = QSSHPNET.VBStrToHPStr((Velposted.PadRight(1)), 1)
              Else
                .Velposted = QSSHPNET.VBStrToHPStr(Space(1), 1)
              End If

              If DiscountFlag IsNot Nothing Then
                .DiscountFlag = QSSHPNET.VBStrToHPStr((DiscountFlag.PadRight(1)), 1)
              Else
                .DiscountFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
              End If

              If Filler IsNot Nothing Then
                .Filler = QSSHPNET.VBStrToHPStr((Filler.PadRight(1)), 1)
              Else
                .Filler = QSSHPNET.VBStrToHPStr(Space(1), 1)
              End If

              .RcTransDate = QSSHPNET.VBDateToCOMP(RcTransDate)

              If RcVendorDesc IsNot Nothing Then
                .RcVendorDesc = QSSHPNET.VBStrToHPStr((RcVendorDesc.PadRight(30)), 30)
              Else
                .RcVendorDesc = QSSHPNET.VBStrToHPStr(Space(30), 30)
              End If

              If RcVeNo IsNot Nothing Then
                .RcVeNo = QSSHPNET.VBStrToHPStr((RcVeNo.PadRight(6)), 6)
              Else
                .RcVeNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
              End If

              If RcObNo IsNot Nothing Then
                .RcObNo = QSSHPNET.VBStrToHPStr((RcObNo.PadRight(8)), 8)
              Else
                .RcObNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
              End If

              If RcCheckNo IsNot Nothing Then
                .RcCheckNo = QSSHPNET.VBStrToHPStr((RcCheckNo.PadRight(8)), 8)
              Else
                .RcCheckNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
              End If

              ' ViDi, ViVe and ViInv exist only in this layout. Their values are dropped entirely
              ' when the QDBI format is requested.
              If ViDi IsNot Nothing Then
                .ViDi = QSSHPNET.VBStrToHPStr((ViDi.PadRight(2)), 2)
              Else
                .ViDi = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              If ViVe IsNot Nothing Then
                .ViVe = QSSHPNET.VBStrToHPStr((ViVe.PadRight(6)), 6)
              Else
                .ViVe = QSSHPNET.VBStrToHPStr(Space(6), 6)
              End If

              If ViInv IsNot Nothing Then
                .ViInv = QSSHPNET.VBStrToHPStr((ViInv.PadRight(30)), 30)
              Else
                .ViInv = QSSHPNET.VBStrToHPStr(Space(30), 30)
              End If

              .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)

              If AuditId IsNot Nothing Then
                ' AuditId gets a 4-character width here against 8 in the QDBI layout.
                .AuditId = QSSHPNET.VBStrToHPStr((AuditId.PadRight(4)), 4)
              Else
                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
              End If

              ' AuditTime is the last field set before the record text is taken from sHPInt.
              .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)

              ' The return value comes from sHPInt's own AsString. As in the QDBI branch, this
              ' must follow all the field assignments.
              AsString = sHPInt.AsString()
            End With
          Catch ex As Exception
            ' The same message-box-then-rethrow handling as in the QDBI branch. The text names the
            ' class and structure but not which layout was being built.
            MsgBox("Error in public AsString.  Class>GLDSYS and structure>APY_ACCOUNTS." + "  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>APY_ACCOUNTS." + "  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          End Try

      End Select '------------------------------------------------------------------------------------end case clause

    End Function

  End Structure

End Class
