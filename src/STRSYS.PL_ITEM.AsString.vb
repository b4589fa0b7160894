' Serializes one PL_ITEM record into a fixed-layout string in one of two layouts, chosen by the
' format name the caller passes. For "QDBI" it copies the record's fields into sQDBIInt. For any
' other name it copies them into sHPInt. Each field goes through a QSSHPNET converter with a fixed
' width, or with digits and decimals, before that structure's own AsString builds the result.
' String fields that are Nothing are replaced by spaces of the same width, so every slot is always
' written. Any conversion failure shows a message box and then surfaces as an
' ApplicationException.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Partial Public Class STRSYS

    Partial Public Structure PL_ITEM
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString. Every call overwrites each field it sets in
        ''' the target structure before serializing, so no value set by an earlier call leaks into
        ''' the fields this branch writes. The same PL_ITEM can produce either layout depending only
        ''' on DataFormatString.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim sDataString As String
            Dim mReturnString As String

            ' Trimming and upper-casing make the choice case- and whitespace-insensitive, so "
            ' qdbi " becomes "QDBI" and takes the QDBI branch. Nothing, an empty string and any
            ' other name fall through to the HP layout.
            sDataString = Trim(UCase(DataFormatString))
            If sDataString = "QDBI" Then
                Try
                    ' The QDBI layout carries a subset of the record: the Sk*, Is*, Ref*, Zero,
                    ' Dist, Whouse, Year and RfuData fields filled in the HP branch are not set
                    ' here.
                    With sQDBIInt
                        If DiNo IsNot Nothing Then
                            ' Unlike the other string fields, DiNo goes through InflateString with
                            ' width 3 and fill character "0" rather than VBStrToHPStr. A Nothing
                            ' DiNo is inflated from three spaces.
                            .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else
                            .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If WhNo IsNot Nothing Then
                            ' PadRight only lengthens a string, so "7" becomes "7 " before
                            ' conversion. A value longer than the width, such as "123" here, is
                            ' passed as is, and the converter's width argument decides what
                            ' reaches the layout.
                            .WhNo = QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2)
                        Else
                            .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If YrNo IsNot Nothing Then
                            ' The year takes four characters in this layout and is converted with
                            ' the "XXXX" pattern, while the HP branch stores YrNo as a plain
                            ' 2-character string.
                            .YrNo = QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
                        Else
                            .YrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If No IsNot Nothing Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(1), 6)
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(1), 6)
                        End If
                        If SkNo IsNot Nothing Then
                            .SkNo = QSSHPNET.VBStrToHPStr(SkNo.PadRight(6), 6)
                        Else
                            .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If IsIsNo IsNot Nothing Then
                            .IsIsNo = QSSHPNET.VBStrToHPStr(IsIsNo.PadRight(6), 6)
                        Else
                            .IsIsNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If LineNo IsNot Nothing Then
                            .LineNo = QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), 4)
                        Else
                            .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' Amounts are written as signed numbers with 9 digits and 2 decimals here,
                        ' whereas the HP branch writes the same four amounts as unsigned numbers
                        ' with 6 digits and no decimals.
                        .Qty = QSSHPNET.VarToQDBISignedNum(Qty, 9, 2)
                        .FillAmt = QSSHPNET.VarToQDBISignedNum(FillAmt, 9, 2)
                        .CancAmt = QSSHPNET.VarToQDBISignedNum(CancAmt, 9, 2)
                        .BissAmt = QSSHPNET.VarToQDBISignedNum(BissAmt, 9, 2)
                        ' SiteNo is the one numeric field converted identically in both branches:
                        ' unsigned, 4 digits, 0 decimals.
                        .SiteNo = QSSHPNET.VarToHPUnsignedNum(SiteNo, 4, 0)
                        If Acctclass IsNot Nothing Then
                            ' Account class is 50 characters wide in this layout and 40 in the HP
                            ' layout.
                            .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50)
                        Else
                            .Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        .Cost = QSSHPNET.VarToQDBISignedNum(Cost, 9, 2)
                        ' Dates in this layout go through VBDateToHPUnsignedNum, while the HP
                        ' branch uses VBDateToCOMP for the same four date fields.
                        .DateFilled = QSSHPNET.VBDateToHPUnsignedNum(DateFilled)
                        .TimeFilled = QSSHPNET.VarToHPUnsignedNum(TimeFilled, 8, 0)
                        If OprIdFill IsNot Nothing Then
                            ' Operator ids are 8 characters here and 4 in the HP layout. Nothing
                            ' becomes 8 spaces.
                            .OprIdFill = QSSHPNET.VBStrToHPStr(OprIdFill.PadRight(8), 8)
                        Else
                            .OprIdFill = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .DateAdded = QSSHPNET.VBDateToHPUnsignedNum(DateAdded)
                        If OprIdAdd IsNot Nothing Then
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(8), 8)
                        Else
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .TimeStamp = QSSHPNET.VarToHPUnsignedNum(TimeStamp, 8, 0)
                        .DatePrnPl = QSSHPNET.VBDateToHPUnsignedNum(DatePrnPl)
                        .DatePrnDs = QSSHPNET.VBDateToHPUnsignedNum(DatePrnDs)
                        If DsMsg IsNot Nothing Then
                            .DsMsg = QSSHPNET.VBStrToHPStr(DsMsg.PadRight(30), 30)
                        Else
                            .DsMsg = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' The record text is produced only after every field above has been
                        ' assigned. A converter that throws partway leaves sQDBIInt partly
                        ' updated, and the Catch below runs.
                        mReturnString = sQDBIInt.AsString()
                    End With
                Catch ex As Exception
                    ' The modal message box blocks until it is dismissed. Only the original
                    ' message and stack-trace text are carried into the new ApplicationException,
                    ' with no inner exception attached.
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>PL_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>PL_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP layout fills sHPInt with the full field set, including the Sk, Is and
                    ' Ref groups, which the QDBI layout omits.
                    With sHPInt
                        If DiNo IsNot Nothing Then
                            ' Here DiNo is a plain 2-character string, not the 3-character
                            ' "0"-filled value the QDBI branch builds.
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If WhNo IsNot Nothing Then
                            .WhNo = QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2)
                        Else
                            .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If YrNo IsNot Nothing Then
                            .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If No IsNot Nothing Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' The Sk group (division, warehouse, year, number) follows the same
                        ' 2/2/2/6 width pattern as the record's own DiNo, WhNo, YrNo and No.
                        If SkDiNo IsNot Nothing Then
                            .SkDiNo = QSSHPNET.VBStrToHPStr(SkDiNo.PadRight(2), 2)
                        Else
                            .SkDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If SkWhNo IsNot Nothing Then
                            .SkWhNo = QSSHPNET.VBStrToHPStr(SkWhNo.PadRight(2), 2)
                        Else
                            .SkWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If SkYrNo IsNot Nothing Then
                            .SkYrNo = QSSHPNET.VBStrToHPStr(SkYrNo.PadRight(2), 2)
                        Else
                            .SkYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If SkPlNo IsNot Nothing Then
                            .SkPlNo = QSSHPNET.VBStrToHPStr(SkPlNo.PadRight(6), 6)
                        Else
                            .SkPlNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If SkNo IsNot Nothing Then
                            .SkNo = QSSHPNET.VBStrToHPStr(SkNo.PadRight(6), 6)
                        Else
                            .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' The Is group repeats the 2/2/2/6 pattern for IsDiNo, IsWhNo, IsYrNo and
                        ' IsPlNo, then adds IsIsNo at 6 characters.
                        If IsDiNo IsNot Nothing Then
                            .IsDiNo = QSSHPNET.VBStrToHPStr(IsDiNo.PadRight(2), 2)
                        Else
                            .IsDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If IsWhNo IsNot Nothing Then
                            .IsWhNo = QSSHPNET.VBStrToHPStr(IsWhNo.PadRight(2), 2)
                        Else
                            .IsWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If IsYrNo IsNot Nothing Then
                            .IsYrNo = QSSHPNET.VBStrToHPStr(IsYrNo.PadRight(2), 2)
                        Else
                            .IsYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If IsPlNo IsNot Nothing Then
                            .IsPlNo = QSSHPNET.VBStrToHPStr(IsPlNo.PadRight(6), 6)
                        Else
                            .IsPlNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If IsIsNo IsNot Nothing Then
                            .IsIsNo = QSSHPNET.VBStrToHPStr(IsIsNo.PadRight(6), 6)
                        Else
                            .IsIsNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' The first Ref group is RefDiNo, RefWhNo and RefYrNo at 2 characters
                        ' each, followed by IsNo at 6, mirroring the second group ending in IsNo1
                        ' below.
                        If RefDiNo IsNot Nothing Then
                            .RefDiNo = QSSHPNET.VBStrToHPStr(RefDiNo.PadRight(2), 2)
                        Else
                            .RefDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If RefWhNo IsNot Nothing Then
                            .RefWhNo = QSSHPNET.VBStrToHPStr(RefWhNo.PadRight(2), 2)
                        Else
                            .RefWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If RefYrNo IsNot Nothing Then
                            .RefYrNo = QSSHPNET.VBStrToHPStr(RefYrNo.PadRight(2), 2)
                        Else
                            .RefYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If IsNo IsNot Nothing Then
                            .IsNo = QSSHPNET.VBStrToHPStr(IsNo.PadRight(6), 6)
                        Else
                            .IsNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Zero IsNot Nothing Then
                            ' Despite its name, Zero is a string field, padded and converted to 4
                            ' characters like the others.
                            .Zero = QSSHPNET.VBStrToHPStr(Zero.PadRight(4), 4)
                        Else
                            .Zero = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' The second Ref group repeats the first with the "1" suffix, using the
                        ' same 2/2/2/6 widths.
                        If RefDiNo1 IsNot Nothing Then
                            .RefDiNo1 = QSSHPNET.VBStrToHPStr(RefDiNo1.PadRight(2), 2)
                        Else
                            .RefDiNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If RefWhNo1 IsNot Nothing Then
                            .RefWhNo1 = QSSHPNET.VBStrToHPStr(RefWhNo1.PadRight(2), 2)
                        Else
                            .RefWhNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If RefYrNo1 IsNot Nothing Then
                            .RefYrNo1 = QSSHPNET.VBStrToHPStr(RefYrNo1.PadRight(2), 2)
                        Else
                            .RefYrNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If IsNo1 IsNot Nothing Then
                            .IsNo1 = QSSHPNET.VBStrToHPStr(IsNo1.PadRight(6), 6)
                        Else
                            .IsNo1 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If LineNo IsNot Nothing Then
                            .LineNo = QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), 4)
                        Else
                            .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Dist IsNot Nothing Then
                            ' Dist, Whouse and Year are separate 2-character fields, written
                            ' independently of DiNo, WhNo and YrNo.
                            .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2)
                        Else
                            .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Whouse IsNot Nothing Then
                            .Whouse = QSSHPNET.VBStrToHPStr(Whouse.PadRight(2), 2)
                        Else
                            .Whouse = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Year IsNot Nothing Then
                            .Year = QSSHPNET.VBStrToHPStr(Year.PadRight(2), 2)
                        Else
                            .Year = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' The amounts are unsigned with 6 digits and no decimals in this layout.
                        .Qty = QSSHPNET.VarToHPUnsignedNum(Qty, 6, 0)
                        .FillAmt = QSSHPNET.VarToHPUnsignedNum(FillAmt, 6, 0)
                        .CancAmt = QSSHPNET.VarToHPUnsignedNum(CancAmt, 6, 0)
                        .BissAmt = QSSHPNET.VarToHPUnsignedNum(BissAmt, 6, 0)
                        .SiteNo = QSSHPNET.VarToHPUnsignedNum(SiteNo, 4, 0)
                        If Acctclass IsNot Nothing Then
                            .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40)
                        Else
                            .Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If
                        ' Cost keeps its 9 digits and 2 decimals but uses the COMP3 converter
                        ' instead of the signed-number converter used by the QDBI branch.
                        .Cost = QSSHPNET.VarToCOMP3(Cost, 9, 2)
                        ' Dates and the time and timestamp values in this layout all use COMP
                        ' converters. The time fields are given 8 digits and 0 decimals.
                        .DateFilled = QSSHPNET.VBDateToCOMP(DateFilled)
                        .TimeFilled = QSSHPNET.VarToCOMP(TimeFilled, 8, 0)
                        If OprIdFill IsNot Nothing Then
                            .OprIdFill = QSSHPNET.VBStrToHPStr(OprIdFill.PadRight(4), 4)
                        Else
                            .OprIdFill = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .DateAdded = QSSHPNET.VBDateToCOMP(DateAdded)
                        If OprIdAdd IsNot Nothing Then
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(4), 4)
                        Else
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .TimeStamp = QSSHPNET.VarToCOMP(TimeStamp, 8, 0)
                        .DatePrnPl = QSSHPNET.VBDateToCOMP(DatePrnPl)
                        .DatePrnDs = QSSHPNET.VBDateToCOMP(DatePrnDs)
                        If DsMsg IsNot Nothing Then
                            .DsMsg = QSSHPNET.VBStrToHPStr(DsMsg.PadRight(30), 30)
                        Else
                            .DsMsg = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If RfuData IsNot Nothing Then
                            ' RfuData exists only in the HP layout and is written as 40
                            ' characters, or 40 spaces when it is Nothing.
                            .RfuData = QSSHPNET.VBStrToHPStr(RfuData.PadRight(40), 40)
                        Else
                            .RfuData = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If
                        ' Same as the QDBI branch: the string comes from sHPInt only after every
                        ' assignment has succeeded.
                        mReturnString = sHPInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>PL_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>PL_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' mReturnString is always assigned before this point, because each branch either sets
            ' it or rethrows from its Catch.
            Return (mReturnString)
        End Function
    End Structure
End Class
