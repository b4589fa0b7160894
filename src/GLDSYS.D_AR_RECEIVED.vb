' Converts a D_AR_RECEIVED record to and from a fixed-width string in one of two layouts: "QDBI"
' (held in sQDBIInt) or the default layout (held in sHPInt). AsString copies each field into the
' chosen layout structure, padding strings and encoding dates and amounts, then asks that
' structure for its string. FromString goes the other way, parsing into the same layout field and
' decoding each value into a new record. The two IMasterfileRetriever methods at the end only
' forward to these two methods. Both conversions show a message box and then throw an
' ApplicationException on any failure.
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS

    Partial Public Structure D_AR_RECEIVED
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Chooses the layout from DataFormatString and fills the matching layout field, which
        ''' keeps those values until the next conversion, then returns that structure's AsString.
        ''' String members that are Nothing are written as the same number of spaces, so a new
        ''' record with no data still gives a full-width result.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is trimmed and upper-cased first, so " qdbi " picks the QDBI layout;
            ' any other value, including an empty string, uses the Case Else layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Fields are written into the shared sQDBIInt instance rather than a local
                        ' one, so a later FromString in QDBI form will overwrite what is set here.
                        With sQDBIInt
                            If RefDist IsNot Nothing Then
                                ' RefDist is padded to 3 and passed to InflateString with "0";
                                ' FromString reads it back with DeflateString to 2 characters, so
                                ' the two calls must change together.
                                .RefDist = InflateString(RefDist.PadRight(3), 3, "0", False)
                            Else
                                .RefDist = InflateString(Space(3), 3, "0", False)
                            End If
                            If RefYear IsNot Nothing Then
                                ' The year is padded to 4 characters with the "XXXX" pattern here,
                                ' while FromString decodes it with "XX", giving a 2-character
                                ' RefYear after a QDBI read.
                                .RefYear = VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
                            Else
                                .RefYear = VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            If No IsNot Nothing Then
                                .No = VBStrToHPStr(No.PadRight(6), 6)
                            Else
                                .No = VBStrToHPStr(Space(6), 6)
                            End If
                            ' Dates in this layout go through VBDateToHPUnsignedNum, and
                            ' FromString undoes them with HPUnsignedNumToVBDate.
                            .DateStamp = VBDateToHPUnsignedNum(DateStamp)
                            .DateEnt = VBDateToHPUnsignedNum(DateEnt)
                            If Desc IsNot Nothing Then
                                .Desc = VBStrToHPStr(Desc.PadRight(30), 30)
                            Else
                                .Desc = VBStrToHPStr(Space(30), 30)
                            End If
                            If Acctclass IsNot Nothing Then
                                .Acctclass = VBStrToHPStr(Acctclass.PadRight(50), 50)
                            Else
                                .Acctclass = VBStrToHPStr(Space(50), 50)
                            End If
                            ' Amount is encoded with 13 and 2 as the size arguments; FromString
                            ' decodes it with QDBISignedNumToVar passing only the 2.
                            .Amount = VarToQDBISignedNum(Amount, 13, 2)
                            If GlOb IsNot Nothing Then
                                .GlOb = VBStrToHPStr(GlOb.PadRight(8), 8)
                            Else
                                .GlOb = VBStrToHPStr(Space(8), 8)
                            End If
                            .ReconAmount = VarToQDBISignedNum(ReconAmount, 13, 2)
                            If ReconOb IsNot Nothing Then
                                .ReconOb = VBStrToHPStr(ReconOb.PadRight(8), 8)
                            Else
                                .ReconOb = VBStrToHPStr(Space(8), 8)
                            End If
                            If Kind IsNot Nothing Then
                                .Kind = VBStrToHPStr(Kind.PadRight(1), 1)
                            Else
                                .Kind = VBStrToHPStr(Space(1), 1)
                            End If
                            If PostType IsNot Nothing Then
                                .PostType = VBStrToHPStr(PostType.PadRight(1), 1)
                            Else
                                .PostType = VBStrToHPStr(Space(1), 1)
                            End If
                            If UseXrGlObFlag IsNot Nothing Then
                                .UseXrGlObFlag = VBStrToHPStr(UseXrGlObFlag.PadRight(1), 1)
                            Else
                                .UseXrGlObFlag = VBStrToHPStr(Space(1), 1)
                            End If
                            If DebitObjtFlag IsNot Nothing Then
                                .DebitObjtFlag = VBStrToHPStr(DebitObjtFlag.PadRight(1), 1)
                            Else
                                .DebitObjtFlag = VBStrToHPStr(Space(1), 1)
                            End If
                            If DebitObjt IsNot Nothing Then
                                .DebitObjt = VBStrToHPStr(DebitObjt.PadRight(1), 8)
                            Else
                                .DebitObjt = VBStrToHPStr(Space(1), 8)
                            End If
                            If Filler IsNot Nothing Then
                                .Filler = VBStrToHPStr(Filler.PadRight(12), 12)
                            Else
                                .Filler = VBStrToHPStr(Space(12), 12)
                            End If
                            If Deposit IsNot Nothing Then
                                .Deposit = VBStrToHPStr(Deposit.PadRight(6), 6)
                            Else
                                .Deposit = VBStrToHPStr(Space(6), 6)
                            End If
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                            If AuditId IsNot Nothing Then
                                .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            ' AuditTime and SeqNo are written as unsigned numbers with 0 as the
                            ' last argument; SeqNo is set only in this layout, and DiNo and YrNo
                            ' are set only in the other.
                            .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                            .SeqNo = VarToHPUnsignedNum(SeqNo, 4, 0)
                            ' The string comes from the layout structure, so field order and
                            ' widths are decided by sQDBIInt, not by the order of the assignments
                            ' above.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message box blocks until the user closes it; the error is then
                        ' raised again as an ApplicationException holding the original message and
                        ' stack trace as text, so callers must catch ApplicationException.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_AR_RECEIVED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString) : Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_AR_RECEIVED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        ' This layout uses narrower widths than QDBI for some fields: RefDist and
                        ' RefYear are 2 characters, Acctclass is 40 and AuditId is 4, so longer
                        ' values written here must fit those widths.
                        With sHPInt
                            If RefDist IsNot Nothing Then
                                ' Unlike the QDBI branch, RefDist is a plain padded string here
                                ' with no InflateString step.
                                .RefDist = VBStrToHPStr(RefDist.PadRight(2), 2)
                            Else
                                .RefDist = VBStrToHPStr(Space(2), 2)
                            End If
                            If RefYear IsNot Nothing Then
                                .RefYear = VBStrToHPStr(RefYear.PadRight(2), 2)
                            Else
                                .RefYear = VBStrToHPStr(Space(2), 2)
                            End If
                            If No IsNot Nothing Then
                                .No = VBStrToHPStr(No.PadRight(6), 6)
                            Else
                                .No = VBStrToHPStr(Space(6), 6)
                            End If
                            ' DiNo and YrNo are written as their own 2-character fields only in
                            ' this layout.
                            If DiNo IsNot Nothing Then
                                .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
                            Else
                                .DiNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If YrNo IsNot Nothing Then
                                .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2)
                            Else
                                .YrNo = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Dates here use VBDateToCOMP, and FromString reads them back with
                            ' COMPToVBDate.
                            .DateStamp = VBDateToCOMP(DateStamp)
                            .DateEnt = VBDateToCOMP(DateEnt)
                            If Desc IsNot Nothing Then
                                .Desc = VBStrToHPStr(Desc.PadRight(30), 30)
                            Else
                                .Desc = VBStrToHPStr(Space(30), 30)
                            End If
                            If Acctclass IsNot Nothing Then
                                .Acctclass = VBStrToHPStr(Acctclass.PadRight(40), 40)
                            Else
                                .Acctclass = VBStrToHPStr(Space(40), 40)
                            End If
                            ' Amounts use VarToCOMP3 with 13 and 2, and FromString decodes them
                            ' with COMP3ToVar using the same 13 and 2.
                            .Amount = VarToCOMP3(Amount, 13, 2)
                            If GlOb IsNot Nothing Then
                                .GlOb = VBStrToHPStr(GlOb.PadRight(8), 8)
                            Else
                                .GlOb = VBStrToHPStr(Space(8), 8)
                            End If
                            .ReconAmount = VarToCOMP3(ReconAmount, 13, 2)
                            If ReconOb IsNot Nothing Then
                                .ReconOb = VBStrToHPStr(ReconOb.PadRight(8), 8)
                            Else
                                .ReconOb = VBStrToHPStr(Space(8), 8)
                            End If
                            If Kind IsNot Nothing Then
                                .Kind = VBStrToHPStr(Kind.PadRight(1), 1)
                            Else
                                .Kind = VBStrToHPStr(Space(1), 1)
                            End If
                            If PostType IsNot Nothing Then
                                .PostType = VBStrToHPStr(PostType.PadRight(1), 1)
                            Else
                                .PostType = VBStrToHPStr(Space(1), 1)
                            End If
                            If UseXrGlObFlag IsNot Nothing Then
                                .UseXrGlObFlag = VBStrToHPStr(UseXrGlObFlag.PadRight(1), 1)
                            Else
                                .UseXrGlObFlag = VBStrToHPStr(Space(1), 1)
                            End If
                            If DebitObjtFlag IsNot Nothing Then
                                .DebitObjtFlag = VBStrToHPStr(DebitObjtFlag.PadRight(1), 1)
                            Else
                                .DebitObjtFlag = VBStrToHPStr(Space(1), 1)
                            End If
                            If DebitObjt IsNot Nothing Then
                                .DebitObjt = VBStrToHPStr(DebitObjt.PadRight(8), 8)
                            Else
                                .DebitObjt = VBStrToHPStr(Space(8), 8)
                            End If
                            If Filler IsNot Nothing Then
                                .Filler = VBStrToHPStr(Filler.PadRight(12), 12)
                            Else
                                .Filler = VBStrToHPStr(Space(12), 12)
                            End If
                            If Deposit IsNot Nothing Then
                                .Deposit = VBStrToHPStr(Deposit.PadRight(6), 6)
                            Else
                                .Deposit = VBStrToHPStr(Space(6), 6)
                            End If
                            .AuditDate = VBDateToCOMP(AuditDate)
                            If AuditId IsNot Nothing Then
                                .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            ' AuditTime goes through VarToCOMP with 8 and 0, and there is no SeqNo
                            ' in this layout.
                            .AuditTime = VarToCOMP(AuditTime, 8, 0)
                            ' The result is produced by sHPInt, which now holds these values until
                            ' the next conversion.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_AR_RECEIVED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString) : Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_AR_RECEIVED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Parses str into the chosen layout field, then builds and returns a new record from it;
        ''' the instance this is called on is changed only in its sQDBIInt or sHPInt field.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_AR_RECEIVED
            Try
                ' Result starts empty, so any member a branch does not assign keeps its default;
                ' for example SeqNo is never set after a read in the default layout.
                Dim Result As New D_AR_RECEIVED
                Select Case UCase(Trim(DataFormatString))
                    Case Is = "QDBI"
                        ' The parsed layout is stored back into this instance's field, so sQDBIInt
                        ' keeps the last record read.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DeflateString takes the 3-character stored RefDist down to 2 characters,
                        ' which undoes the InflateString call in AsString.
                        Result.RefDist = DeflateString(sQDBIInt.RefDist, 2, "0", True)
                        Result.RefYear = QDBIYearToVBStr(sQDBIInt.RefYear, "XX")
                        Result.No = HPStrToVBStr(sQDBIInt.No)
                        ' DiNo and YrNo are filled from the same stored RefDist and RefYear, so
                        ' after a QDBI read DiNo equals RefDist and YrNo equals RefYear.
                        Result.DiNo = DeflateString(sQDBIInt.RefDist, 2, "0", True)
                        Result.YrNo = QDBIYearToVBStr(sQDBIInt.RefYear, "XX")
                        Result.DateStamp = HPUnsignedNumToVBDate(sQDBIInt.DateStamp)
                        Result.DateEnt = HPUnsignedNumToVBDate(sQDBIInt.DateEnt)
                        Result.Desc = HPStrToVBStr(sQDBIInt.Desc)
                        Result.Acctclass = HPStrToVBStr(sQDBIInt.Acctclass)
                        ' Only the decimal count 2 is passed when decoding amounts, to match the
                        ' 13 and 2 used when writing them.
                        Result.Amount = QDBISignedNumToVar(sQDBIInt.Amount, 2)
                        Result.GlOb = HPStrToVBStr(sQDBIInt.GlOb)
                        Result.ReconAmount = QDBISignedNumToVar(sQDBIInt.ReconAmount, 2)
                        Result.ReconOb = HPStrToVBStr(sQDBIInt.ReconOb)
                        Result.Kind = HPStrToVBStr(sQDBIInt.Kind)
                        Result.PostType = HPStrToVBStr(sQDBIInt.PostType)
                        Result.UseXrGlObFlag = HPStrToVBStr(sQDBIInt.UseXrGlObFlag)
                        Result.DebitObjtFlag = HPStrToVBStr(sQDBIInt.DebitObjtFlag)
                        Result.DebitObjt = HPStrToVBStr(sQDBIInt.DebitObjt)
                        Result.Filler = HPStrToVBStr(sQDBIInt.Filler)
                        Result.Deposit = HPStrToVBStr(sQDBIInt.Deposit)
                        Result.AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        Result.AuditId = HPStrToVBStr(sQDBIInt.AuditId)
                        ' AuditTime and SeqNo come back through HPUnsignedNumToVar with 0, the
                        ' same last argument used when they were written.
                        Result.AuditTime = HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                        Result.SeqNo = HPUnsignedNumToVar(sQDBIInt.SeqNo, 0)
                    Case Else
                        ' sHPInt is replaced with the parsed layout and keeps that value until the
                        ' next conversion.
                        sHPInt = sHPInt.FromString(str)
                        Result.RefDist = HPStrToVBStr(sHPInt.RefDist)
                        Result.RefYear = HPStrToVBStr(sHPInt.RefYear)
                        Result.No = HPStrToVBStr(sHPInt.No)
                        Result.DiNo = HPStrToVBStr(sHPInt.DiNo)
                        Result.YrNo = HPStrToVBStr(sHPInt.YrNo)
                        Result.DateStamp = COMPToVBDate(sHPInt.DateStamp)
                        Result.DateEnt = COMPToVBDate(sHPInt.DateEnt)
                        Result.Desc = HPStrToVBStr(sHPInt.Desc)
                        Result.Acctclass = HPStrToVBStr(sHPInt.Acctclass)
                        ' COMP3ToVar is given the same 13 and 2 that VarToCOMP3 used in AsString,
                        ' so both sides must keep those numbers in step.
                        Result.Amount = COMP3ToVar(sHPInt.Amount, 13, 2)
                        Result.GlOb = HPStrToVBStr(sHPInt.GlOb)
                        Result.ReconAmount = COMP3ToVar(sHPInt.ReconAmount, 13, 2)
                        Result.ReconOb = HPStrToVBStr(sHPInt.ReconOb)
                        Result.Kind = HPStrToVBStr(sHPInt.Kind)
                        Result.PostType = HPStrToVBStr(sHPInt.PostType)
                        Result.UseXrGlObFlag = HPStrToVBStr(sHPInt.UseXrGlObFlag)
                        Result.DebitObjtFlag = HPStrToVBStr(sHPInt.DebitObjtFlag)
                        Result.DebitObjt = HPStrToVBStr(sHPInt.DebitObjt)
                        Result.Filler = HPStrToVBStr(sHPInt.Filler)
                        Result.Deposit = HPStrToVBStr(sHPInt.Deposit)
                        Result.AuditDate = COMPToVBDate(sHPInt.AuditDate)
                        Result.AuditId = HPStrToVBStr(sHPInt.AuditId)
                        ' AuditTime comes back through COMPToVar with 0, matching VarToCOMP in
                        ' AsString; this layout has no SeqNo to read.
                        Result.AuditTime = COMPToVar(sHPInt.AuditTime, 0)
                End Select
                ' The record is returned by value, so the caller gets a copy that does not share
                ' the layout fields.
                Return Result
            Catch ex As Exception
                ' On any parse or decode failure the user sees the message box first, then an
                ' ApplicationException with the same text is thrown.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_AR_RECEIVED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString) : Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_AR_RECEIVED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function
        'Implement IMasterfileRetriever  
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The string is built from Me with its own format choice; the obj argument is not
            ' read.
            Return Me.AsString(DataFormatString)
        End Function
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The new record is returned as the interface type, so the structure is boxed and
            ' callers must cast it back to D_AR_RECEIVED to reach its fields.
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure
End Class
