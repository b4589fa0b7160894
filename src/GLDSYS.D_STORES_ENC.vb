' Converts a D_STORES_ENC record to and from a fixed-width text record in one of two layouts,
' chosen by a format name. "QDBI" selects the sQDBIInt layout, and every other name selects the
' sHPInt layout. AsString pads each field, encodes it into the chosen layout structure and returns
' that structure's text. FromString decodes the text back into a new record. ObjectToString and
' StringToObject expose the pair through IMasterfileRetriever. Both directions overwrite the
' shared sQDBIInt or sHPInt field as scratch state, and any error is shown in a message box and
' then rethrown.
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

  Partial Public Structure D_STORES_ENC
    Implements TELTANORNetBase.IMasterfileRetriever

#Region " Physical File Structure "
#End Region

#Region "IMasterfileRetriever Implementation"
    ''' <summary>
    ''' Encodes the current field values into the layout picked by DataFormatString and returns the
    ''' resulting text.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
      Try
        ' The name is trimmed and upper-cased before matching, so " qdbi " selects the QDBI
        ' branch. An empty or unknown name falls to Case Else and produces the HP layout.
        Select Case Trim(UCase(DataFormatString))
          Case "QDBI"
            With sQDBIInt
              ' In the QDBI layout RefDist takes three characters, passed through InflateString
              ' with fill "0", while the HP layout stores it as two. FromString deflates it back
              ' to two, so the two directions must keep these widths in step.
              If Not RefDist Is Nothing Then .RefDist = QSSHPNet.InflateString(RefDist.PadRight(3), 3, "0", False).ToCharArray() Else .RefDist = QSSHPNet.InflateString(Space(3), 3, "0", False).ToCharArray()
              ' Each string field follows the same rule: a Nothing value becomes Space(n), and
              ' anything else is right-padded to n. For example, No "123" is sent as "123   " with
              ' width 6. PadRight never shortens, so any cutting of a longer value is left to the
              ' helper with width n.
              If Not No Is Nothing Then .No = QSSHPNet.VBStrToHPStr(No.PadRight(6), 6).ToCharArray() Else .No = QSSHPNet.VBStrToHPStr(Space(6), 6).ToCharArray()
              If Not LineNo Is Nothing Then .LineNo = QSSHPNet.VBStrToHPStr(LineNo.PadRight(4), 4).ToCharArray() Else .LineNo = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray()
              ' YrNo is written through VBStrToQDBIYear with the pattern "XXXX", but read back in
              ' FromString with "XX". In the HP layout it is a plain two-character string.
              If Not YrNo Is Nothing Then .YrNo = QSSHPNet.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX").ToCharArray() Else .YrNo = QSSHPNet.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray()
              ' Dates are not checked for Nothing. DateStamp is handed straight to
              ' VBDateToHPUnsignedNum, and AuditDate is handled the same way further down.
              .DateStamp = QSSHPNet.VBDateToHPUnsignedNum(DateStamp).ToCharArray()
              If Not SkNo Is Nothing Then .SkNo = QSSHPNet.VBStrToHPStr(SkNo.PadRight(6), 6).ToCharArray() Else .SkNo = QSSHPNet.VBStrToHPStr(Space(6), 6).ToCharArray()
              If Not DescFlag Is Nothing Then .DescFlag = QSSHPNet.VBStrToHPStr(DescFlag.PadRight(2), 2).ToCharArray() Else .DescFlag = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray()
              ' Widths differ between layouts. Desc is 40 here but 22 in HP, Acctclass is 50
              ' versus 40, and AuditId is 8 versus 4. Moving a record from one layout to the other
              ' can therefore change how much text each slot holds.
              If Not Desc Is Nothing Then .Desc = QSSHPNet.VBStrToHPStr(Desc.PadRight(40), 40).ToCharArray() Else .Desc = QSSHPNet.VBStrToHPStr(Space(40), 40).ToCharArray()
              If Not Fund Is Nothing Then .Fund = QSSHPNet.VBStrToHPStr(Fund.PadRight(8), 8).ToCharArray() Else .Fund = QSSHPNet.VBStrToHPStr(Space(8), 8).ToCharArray()
              If Not Flag Is Nothing Then .Flag = QSSHPNet.VBStrToHPStr(Flag.PadRight(2), 2).ToCharArray() Else .Flag = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray()
              If Not Quantity Is Nothing Then .Quantity = QSSHPNet.VBStrToHPStr(Quantity.PadRight(6), 6).ToCharArray() Else .Quantity = QSSHPNet.VBStrToHPStr(Space(6), 6).ToCharArray()
              If Not Acctclass Is Nothing Then .Acctclass = QSSHPNet.VBStrToHPStr(Acctclass.PadRight(50), 50).ToCharArray() Else .Acctclass = QSSHPNet.VBStrToHPStr(Space(50), 50).ToCharArray()
              ' Amount and Amount1 are encoded as signed numbers with 13 digits and 2 decimals.
              ' The HP branch packs them with VarToCOMP3 using the same 13 and 2, and FromString
              ' decodes with 2 decimals to match.
              .Amount = QSSHPNet.VarToQDBISignedNum(Amount, 13, 2).ToCharArray()
              .Amount1 = QSSHPNet.VarToQDBISignedNum(Amount1, 13, 2).ToCharArray()
              If Not Version Is Nothing Then .Version = QSSHPNet.VBStrToHPStr(Version.PadRight(1), 1).ToCharArray() Else .Version = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray()
              If Not DelFlag Is Nothing Then .DelFlag = QSSHPNet.VBStrToHPStr(DelFlag.PadRight(1), 1).ToCharArray() Else .DelFlag = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray()
              If Not Rfu Is Nothing Then .Rfu = QSSHPNet.VBStrToHPStr(Rfu.PadRight(30), 30).ToCharArray() Else .Rfu = QSSHPNet.VBStrToHPStr(Space(30), 30).ToCharArray()
              .AuditDate = QSSHPNet.VBDateToHPUnsignedNum(AuditDate).ToCharArray()
              If Not AuditId Is Nothing Then .AuditId = QSSHPNet.VBStrToHPStr(AuditId.PadRight(8), 8).ToCharArray() Else .AuditId = QSSHPNet.VBStrToHPStr(Space(8), 8).ToCharArray()
              ' AuditTime is an unsigned number of 8 digits with no decimals.
              .AuditTime = QSSHPNet.VarToHPUnsignedNum(AuditTime, 8, 0).ToCharArray()
              ' The text comes from the layout structure itself, so it reflects every slot
              ' assigned above in this call.
              Return sQDBIInt.AsString
            End With
          Case Else
            ' The HP layout has four slots the QDBI branch never writes: Zero, RefDist1, No1 and
            ' Dist. Each is padded or blanked like the other strings.
            With sHPInt
              If Not RefDist Is Nothing Then .RefDist = QSSHPNet.VBStrToHPStr(RefDist.PadRight(2), 2).ToCharArray() Else .RefDist = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray()
              If Not No Is Nothing Then .No = QSSHPNet.VBStrToHPStr(No.PadRight(6), 6).ToCharArray() Else .No = QSSHPNet.VBStrToHPStr(Space(6), 6).ToCharArray()
              If Not Zero Is Nothing Then .Zero = QSSHPNet.VBStrToHPStr(Zero.PadRight(4), 4).ToCharArray() Else .Zero = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray()
              If Not RefDist1 Is Nothing Then .RefDist1 = QSSHPNet.VBStrToHPStr(RefDist1.PadRight(2), 2).ToCharArray() Else .RefDist1 = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray()
              If Not No1 Is Nothing Then .No1 = QSSHPNet.VBStrToHPStr(No1.PadRight(6), 6).ToCharArray() Else .No1 = QSSHPNet.VBStrToHPStr(Space(6), 6).ToCharArray()
              If Not LineNo Is Nothing Then .LineNo = QSSHPNet.VBStrToHPStr(LineNo.PadRight(4), 4).ToCharArray() Else .LineNo = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray()
              If Not Dist Is Nothing Then .Dist = QSSHPNet.VBStrToHPStr(Dist.PadRight(2), 2).ToCharArray() Else .Dist = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray()
              If Not YrNo Is Nothing Then .YrNo = QSSHPNet.VBStrToHPStr(YrNo.PadRight(2), 2).ToCharArray() Else .YrNo = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray()
              ' In the HP layout, DateStamp and AuditDate are stored with VBDateToCOMP rather than
              ' as unsigned text numbers.
              .DateStamp = QSSHPNet.VBDateToCOMP(DateStamp).ToCharArray()
              If Not SkNo Is Nothing Then .SkNo = QSSHPNet.VBStrToHPStr(SkNo.PadRight(6), 6).ToCharArray() Else .SkNo = QSSHPNet.VBStrToHPStr(Space(6), 6).ToCharArray()
              If Not DescFlag Is Nothing Then .DescFlag = QSSHPNet.VBStrToHPStr(DescFlag.PadRight(2), 2).ToCharArray() Else .DescFlag = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray()
              If Not Desc Is Nothing Then .Desc = QSSHPNet.VBStrToHPStr(Desc.PadRight(22), 22).ToCharArray() Else .Desc = QSSHPNet.VBStrToHPStr(Space(22), 22).ToCharArray()
              If Not Fund Is Nothing Then .Fund = QSSHPNet.VBStrToHPStr(Fund.PadRight(8), 8).ToCharArray() Else .Fund = QSSHPNet.VBStrToHPStr(Space(8), 8).ToCharArray()
              If Not Flag Is Nothing Then .Flag = QSSHPNet.VBStrToHPStr(Flag.PadRight(2), 2).ToCharArray() Else .Flag = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray()
              If Not Quantity Is Nothing Then .Quantity = QSSHPNet.VBStrToHPStr(Quantity.PadRight(6), 6).ToCharArray() Else .Quantity = QSSHPNet.VBStrToHPStr(Space(6), 6).ToCharArray()
              If Not Acctclass Is Nothing Then .Acctclass = QSSHPNet.VBStrToHPStr(Acctclass.PadRight(40), 40).ToCharArray() Else .Acctclass = QSSHPNet.VBStrToHPStr(Space(40), 40).ToCharArray()
              .Amount = QSSHPNet.VarToCOMP3(Amount, 13, 2).ToCharArray()
              .Amount1 = QSSHPNet.VarToCOMP3(Amount1, 13, 2).ToCharArray()
              If Not Version Is Nothing Then .Version = QSSHPNet.VBStrToHPStr(Version.PadRight(1), 1).ToCharArray() Else .Version = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray()
              If Not DelFlag Is Nothing Then .DelFlag = QSSHPNet.VBStrToHPStr(DelFlag.PadRight(1), 1).ToCharArray() Else .DelFlag = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray()
              If Not Rfu Is Nothing Then .Rfu = QSSHPNet.VBStrToHPStr(Rfu.PadRight(30), 30).ToCharArray() Else .Rfu = QSSHPNet.VBStrToHPStr(Space(30), 30).ToCharArray()
              .AuditDate = QSSHPNet.VBDateToCOMP(AuditDate).ToCharArray()
              If Not AuditId Is Nothing Then .AuditId = QSSHPNet.VBStrToHPStr(AuditId.PadRight(4), 4).ToCharArray() Else .AuditId = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray()
              ' AuditTime uses VarToCOMP with 8 digits and 0 decimals, and is read back by
              ' COMPToVar with 0 decimals.
              .AuditTime = QSSHPNet.VarToCOMP(AuditTime, 8, 0).ToCharArray()
              Return sHPInt.AsString
            End With
        End Select
      Catch ex As Exception
        ' Any failure in either branch shows a message box and then throws an
        ' ApplicationException. Its message carries the original message and stack trace as text,
        ' so callers see ApplicationException whatever the original exception type was.
        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_STORES_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_STORES_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function

    ''' <summary>
    ''' Parses str in the named layout into a new record and returns it. The instance this is called
    ''' on keeps its own fields, but its sQDBIInt or sHPInt field is replaced by the parsed layout.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_STORES_ENC
      Try
        ' Result starts from the constructor given Nothing. Any field not assigned below keeps the
        ' value that constructor sets, which in the QDBI branch applies to Zero and RefDist1.
        Dim Result As New D_STORES_ENC(Nothing)
        Select Case Trim(UCase(DataFormatString))
          Case "QDBI"
            sQDBIInt = sQDBIInt.FromString(str)
            ' DeflateString with width 2 and fill "0" reverses the three-character inflation done
            ' by AsString.
            Result.RefDist = QSSHPNet.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
            Result.No = QSSHPNet.HPStrToVBStr(New String(sQDBIInt.No))
            ' The QDBI layout has only one number slot, so No1 is filled with the same value as
            ' No.
            Result.No1 = QSSHPNet.HPStrToVBStr(New String(sQDBIInt.No))
            Result.LineNo = QSSHPNet.HPStrToVBStr(New String(sQDBIInt.LineNo))
            ' Dist is filled from the RefDist slot, so after a QDBI read Dist and RefDist always
            ' hold the same text.
            Result.Dist = QSSHPNet.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
            Result.YrNo = QSSHPNet.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
            Result.DateStamp = QSSHPNet.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
            Result.SkNo = QSSHPNet.HPStrToVBStr(New String(sQDBIInt.SkNo))
            Result.DescFlag = QSSHPNet.HPStrToVBStr(New String(sQDBIInt.DescFlag))
            Result.Desc = QSSHPNet.HPStrToVBStr(New String(sQDBIInt.Desc))
            Result.Fund = QSSHPNet.HPStrToVBStr(New String(sQDBIInt.Fund))
            Result.Flag = QSSHPNet.HPStrToVBStr(New String(sQDBIInt.Flag))
            Result.Quantity = QSSHPNet.HPStrToVBStr(New String(sQDBIInt.Quantity))
            Result.Acctclass = QSSHPNet.HPStrToVBStr(New String(sQDBIInt.Acctclass))
            ' Amounts are decoded with 2 decimals and converted to Double with CDbl. A value that
            ' CDbl cannot convert raises an error into the Catch below.
            Result.Amount = CDbl(QSSHPNet.QDBISignedNumToVar(New String(sQDBIInt.Amount), 2))
            Result.Amount1 = CDbl(QSSHPNet.QDBISignedNumToVar(New String(sQDBIInt.Amount1), 2))
            Result.Version = QSSHPNet.HPStrToVBStr(New String(sQDBIInt.Version))
            Result.DelFlag = QSSHPNet.HPStrToVBStr(New String(sQDBIInt.DelFlag))
            Result.Rfu = QSSHPNet.HPStrToVBStr(New String(sQDBIInt.Rfu))
            Result.AuditDate = QSSHPNet.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
            Result.AuditId = QSSHPNet.HPStrToVBStr(New String(sQDBIInt.AuditId))
            ' AuditTime is decoded with 0 decimals and converted with CInt. A value outside
            ' Integer range overflows and goes to the Catch.
            Result.AuditTime = CInt(QSSHPNet.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
          Case Else
            ' The HP branch reads every layout slot back into the field of the same name, one for
            ' one.
            sHPInt = sHPInt.FromString(str)
            Result.RefDist = QSSHPNet.HPStrToVBStr(New String(sHPInt.RefDist))
            Result.No = QSSHPNet.HPStrToVBStr(New String(sHPInt.No))
            Result.Zero = QSSHPNet.HPStrToVBStr(New String(sHPInt.Zero))
            Result.RefDist1 = QSSHPNet.HPStrToVBStr(New String(sHPInt.RefDist1))
            Result.No1 = QSSHPNet.HPStrToVBStr(New String(sHPInt.No1))
            Result.LineNo = QSSHPNet.HPStrToVBStr(New String(sHPInt.LineNo))
            Result.Dist = QSSHPNet.HPStrToVBStr(New String(sHPInt.Dist))
            Result.YrNo = QSSHPNet.HPStrToVBStr(New String(sHPInt.YrNo))
            Result.DateStamp = QSSHPNet.COMPToVBDate(New String(sHPInt.DateStamp))
            Result.SkNo = QSSHPNet.HPStrToVBStr(New String(sHPInt.SkNo))
            Result.DescFlag = QSSHPNet.HPStrToVBStr(New String(sHPInt.DescFlag))
            Result.Desc = QSSHPNet.HPStrToVBStr(New String(sHPInt.Desc))
            Result.Fund = QSSHPNet.HPStrToVBStr(New String(sHPInt.Fund))
            Result.Flag = QSSHPNet.HPStrToVBStr(New String(sHPInt.Flag))
            Result.Quantity = QSSHPNet.HPStrToVBStr(New String(sHPInt.Quantity))
            Result.Acctclass = QSSHPNet.HPStrToVBStr(New String(sHPInt.Acctclass))
            ' COMP3ToVar is given 13 digits and 2 decimals, mirroring VarToCOMP3 in AsString.
            Result.Amount = CDbl(QSSHPNet.COMP3ToVar(New String(sHPInt.Amount), 13, 2))
            Result.Amount1 = CDbl(QSSHPNet.COMP3ToVar(New String(sHPInt.Amount1), 13, 2))
            Result.Version = QSSHPNet.HPStrToVBStr(New String(sHPInt.Version))
            Result.DelFlag = QSSHPNet.HPStrToVBStr(New String(sHPInt.DelFlag))
            Result.Rfu = QSSHPNet.HPStrToVBStr(New String(sHPInt.Rfu))
            Result.AuditDate = QSSHPNet.COMPToVBDate(New String(sHPInt.AuditDate))
            Result.AuditId = QSSHPNet.HPStrToVBStr(New String(sHPInt.AuditId))
            Result.AuditTime = CInt(QSSHPNet.COMPToVar(New String(sHPInt.AuditTime), 0))
        End Select
        ' Result is returned only when every field decoded without an exception.
        Return Result
      Catch ex As Exception
        ' Same reporting as AsString: a message box, then an ApplicationException that carries the
        ' original message and stack trace as text.
        MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_STORES_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_STORES_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function

    ''' <summary>
    ''' The text is built from the instance this is called on through AsString. The obj argument is
    ''' not read.
    ''' </summary>
    Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
      Return AsString(DataFormatString)
    End Function

    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
      ' FromString already returns D_STORES_ENC, so the inner CType changes nothing. Converting
      ' the structure to the interface boxes it, so the caller gets a boxed copy of the parsed
      ' record.
      Return CType(CType(FromString(str, DataFormatString), D_STORES_ENC), TELTANORNetBase.IMasterfileRetriever)
    End Function
#End Region

  End Structure

End Class
