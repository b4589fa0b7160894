' Converts one RATE record to and from fixed-width text in one of two layouts chosen by
' DataFormatString: "QDBI", or the HP layout for any other value. AsString copies each field of
' the structure into the scratch record sQDBIInt or sHPInt through a per-type converter, then
' returns that record's own text. FromString parses text into the same scratch record and copies
' each field back through the inverse converter into a new RATE. Both layouts hold the same four
' repeated groups of name, type, amount and number fields, but their widths and numeric encodings
' differ, so each direction must use the converter and size pairs of the same layout.
' ObjectToString and StringToObject expose this pair through IMasterfileRetriever.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.CollectionsExtensions
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.ArrayExtensions


Partial Public Class PERPAY
    Partial Public Structure RATE
        Implements IMasterfileRetriever

#Region "Module supplied Properties and Methods"
        ''' <summary>
        ''' Builds the text by filling the fields of one scratch record and then returning that
        ''' record's AsString. A string field that is Nothing is written as blanks of the field's
        ''' width, so Nothing and an all-space value give the same text. Numbers go through
        ''' converters that take a digit count and a decimal count, and FromString must read them
        ''' back with the matching sizes.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim MsgString As String
            ' UCase and Trim make the match case-insensitive and ignore surrounding spaces, so "
            ' qdbi" picks the QDBI layout. Every other value, an empty string included, takes the
            ' Case Else HP layout rather than raising an error.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' The With block writes straight into the sQDBIInt field, so that scratch
                        ' record keeps the values of the last AsString or FromString call that
                        ' used this layout.
                        With sQDBIInt
                            ' Every string field has the same shape. When the value is set it is
                            ' PadRight'ed to the field width, and when it is Nothing it is
                            ' replaced by Space of that width, so the converter never receives a
                            ' null.
                            If DiNo IsNot Nothing Then
                                ' PadRight only lengthens, so "7" becomes "7" followed by two
                                ' spaces. A value longer than 3 characters reaches InflateString
                                ' unshortened. The width 3 and the "0" fill are handed to
                                ' InflateString, and FromString undoes this with DeflateString to
                                ' a width of 2.
                                .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False).ToCharArray
                            Else
                                .DiNo = InflateString(Space(3), 3, "0", False).ToCharArray
                            End If
                            If FyNo IsNot Nothing Then
                                ' FyNo gets 4 characters here with the "XXXX" pattern, while the
                                ' HP layout stores it in 2. FromString converts it back with the
                                ' "XX" pattern, so the two patterns have to change together.
                                .FyNo = VBStrToQDBIYear(FyNo.PadRight(4), "XXXX").ToCharArray
                            Else
                                .FyNo = VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                            End If
                            If RecType IsNot Nothing Then
                                .RecType = VBStrToHPStr(RecType.PadRight(2), 2).ToCharArray
                            Else
                                .RecType = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' Numeric fields have no Nothing check. Whatever SeqNo holds goes to
                            ' VarToHPUnsignedNum with 6 digits and 0 decimals, which is the same
                            ' converter and the same sizes the HP branch uses.
                            .SeqNo = VarToHPUnsignedNum(SeqNo, 6, 0).ToCharArray
                            If Name1 IsNot Nothing Then
                                .Name1 = VBStrToHPStr(Name1.PadRight(8), 8).ToCharArray
                            Else
                                .Name1 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If BenType1 IsNot Nothing Then
                                .BenType1 = VBStrToHPStr(BenType1.PadRight(1), 1).ToCharArray
                            Else
                                .BenType1 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PrjType1 IsNot Nothing Then
                                .PrjType1 = VBStrToHPStr(PrjType1.PadRight(1), 1).ToCharArray
                            Else
                                .PrjType1 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' Amounts use the signed converter with a digit count and a decimal
                            ' count: BaseAmt and ProjAmt get (5, 2) and LimitAmt gets (9, 2).
                            ' FromString passes only the decimal count 2 to QDBISignedNumToVar.
                            .BaseAmt1 = VarToQDBISignedNum(BaseAmt1, 5, 2).ToCharArray
                            ' QDBI gives LimitAmt 9 digits in this one field. The HP branch gives
                            ' LimitAmt only 5 digits and keeps a separate 9-digit LimitBig plus a
                            ' BigLimitOk string, neither of which this layout has.
                            .LimitAmt1 = VarToQDBISignedNum(LimitAmt1, 9, 2).ToCharArray
                            .ProjAmt1 = VarToQDBISignedNum(ProjAmt1, 5, 2).ToCharArray
                            ' BenNo and VdNo use the unsigned converter with 2 and 4 digits and 0
                            ' decimals, and they are written identically in both layouts.
                            .BenNo1 = VarToHPUnsignedNum(BenNo1, 2, 0).ToCharArray
                            .VdNo1 = VarToHPUnsignedNum(VdNo1, 4, 0).ToCharArray
                            ' Rfu is 20 characters in QDBI but 14 in HP, so text written in one
                            ' layout cannot be read with the other.
                            If Rfu1 IsNot Nothing Then
                                .Rfu1 = VBStrToHPStr(Rfu1.PadRight(20), 20).ToCharArray
                            Else
                                .Rfu1 = VBStrToHPStr(Space(20), 20).ToCharArray
                            End If
                            ' Groups 2, 3 and 4 repeat group 1 field for field, with the same
                            ' widths and converters. A change to one group's layout has to be made
                            ' in all four groups and in both FromString branches.
                            If Name2 IsNot Nothing Then
                                .Name2 = VBStrToHPStr(Name2.PadRight(8), 8).ToCharArray
                            Else
                                .Name2 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If BenType2 IsNot Nothing Then
                                .BenType2 = VBStrToHPStr(BenType2.PadRight(1), 1).ToCharArray
                            Else
                                .BenType2 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PrjType2 IsNot Nothing Then
                                .PrjType2 = VBStrToHPStr(PrjType2.PadRight(1), 1).ToCharArray
                            Else
                                .PrjType2 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .BaseAmt2 = VarToQDBISignedNum(BaseAmt2, 5, 2).ToCharArray
                            .LimitAmt2 = VarToQDBISignedNum(LimitAmt2, 9, 2).ToCharArray
                            .ProjAmt2 = VarToQDBISignedNum(ProjAmt2, 5, 2).ToCharArray
                            .BenNo2 = VarToHPUnsignedNum(BenNo2, 2, 0).ToCharArray
                            .VdNo2 = VarToHPUnsignedNum(VdNo2, 4, 0).ToCharArray
                            If Rfu2 IsNot Nothing Then
                                .Rfu2 = VBStrToHPStr(Rfu2.PadRight(20), 20).ToCharArray
                            Else
                                .Rfu2 = VBStrToHPStr(Space(20), 20).ToCharArray
                            End If
                            If Name3 IsNot Nothing Then
                                .Name3 = VBStrToHPStr(Name3.PadRight(8), 8).ToCharArray
                            Else
                                .Name3 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If BenType3 IsNot Nothing Then
                                .BenType3 = VBStrToHPStr(BenType3.PadRight(1), 1).ToCharArray
                            Else
                                .BenType3 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PrjType3 IsNot Nothing Then
                                .PrjType3 = VBStrToHPStr(PrjType3.PadRight(1), 1).ToCharArray
                            Else
                                .PrjType3 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .BaseAmt3 = VarToQDBISignedNum(BaseAmt3, 5, 2).ToCharArray
                            .LimitAmt3 = VarToQDBISignedNum(LimitAmt3, 9, 2).ToCharArray
                            .ProjAmt3 = VarToQDBISignedNum(ProjAmt3, 5, 2).ToCharArray
                            .BenNo3 = VarToHPUnsignedNum(BenNo3, 2, 0).ToCharArray
                            .VdNo3 = VarToHPUnsignedNum(VdNo3, 4, 0).ToCharArray
                            If Rfu3 IsNot Nothing Then
                                .Rfu3 = VBStrToHPStr(Rfu3.PadRight(20), 20).ToCharArray
                            Else
                                .Rfu3 = VBStrToHPStr(Space(20), 20).ToCharArray
                            End If
                            If Name4 IsNot Nothing Then
                                .Name4 = VBStrToHPStr(Name4.PadRight(8), 8).ToCharArray
                            Else
                                .Name4 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If BenType4 IsNot Nothing Then
                                .BenType4 = VBStrToHPStr(BenType4.PadRight(1), 1).ToCharArray
                            Else
                                .BenType4 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PrjType4 IsNot Nothing Then
                                .PrjType4 = VBStrToHPStr(PrjType4.PadRight(1), 1).ToCharArray
                            Else
                                .PrjType4 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .BaseAmt4 = VarToQDBISignedNum(BaseAmt4, 5, 2).ToCharArray
                            .LimitAmt4 = VarToQDBISignedNum(LimitAmt4, 9, 2).ToCharArray
                            .ProjAmt4 = VarToQDBISignedNum(ProjAmt4, 5, 2).ToCharArray
                            .BenNo4 = VarToHPUnsignedNum(BenNo4, 2, 0).ToCharArray
                            .VdNo4 = VarToHPUnsignedNum(VdNo4, 4, 0).ToCharArray
                            If Rfu4 IsNot Nothing Then
                                .Rfu4 = VBStrToHPStr(Rfu4.PadRight(20), 20).ToCharArray
                            Else
                                .Rfu4 = VBStrToHPStr(Space(20), 20).ToCharArray
                            End If
                            ' AuditId is 8 characters here but 4 in the HP branch. PadRight does
                            ' not shorten, so an 8-character id written through the HP branch
                            ' reaches VBStrToHPStr at full length with a width of 4.
                            If AuditId IsNot Nothing Then
                                .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8).ToCharArray
                            Else
                                .AuditId = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' The audit date and time use unsigned-number converters here, while
                            ' the HP branch uses the COMP converters for the same two fields.
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate).ToCharArray
                            .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0).ToCharArray
                        End With
                        ' This line is reached only when every conversion above succeeded. Any
                        ' converter exception skips it and lands in the Catch below.
                        Return sQDBIInt.AsString
                    Catch ex As System.Exception
                        ' MsgBox shows a modal dialog and blocks until it is dismissed, so this
                        ' path needs an interactive session. The dialog appears before the
                        ' exception is raised.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The new ApplicationException carries the original message and stack
                        ' trace only as text, not as an inner exception. Callers therefore catch
                        ' ApplicationException whatever the converter actually threw.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' The HP layout keeps the same field order as QDBI, but DiNo and FyNo are plain
                ' 2-character strings, amounts are packed with VarToCOMP3, and each group adds
                ' BigLimitOk and LimitBig.
                Case Else
                    Try
                        With sHPInt
                            If DiNo IsNot Nothing Then
                                ' Unlike the QDBI branch, DiNo is not inflated with "0" here. It
                                ' is padded to 2 characters and written as text.
                                .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray
                            Else
                                .DiNo = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If FyNo IsNot Nothing Then
                                .FyNo = VBStrToHPStr(FyNo.PadRight(2), 2).ToCharArray
                            Else
                                .FyNo = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If RecType IsNot Nothing Then
                                .RecType = VBStrToHPStr(RecType.PadRight(2), 2).ToCharArray
                            Else
                                .RecType = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            .SeqNo = VarToHPUnsignedNum(SeqNo, 6, 0).ToCharArray
                            If Name1 IsNot Nothing Then
                                .Name1 = VBStrToHPStr(Name1.PadRight(8), 8).ToCharArray
                            Else
                                .Name1 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If BenType1 IsNot Nothing Then
                                .BenType1 = VBStrToHPStr(BenType1.PadRight(1), 1).ToCharArray
                            Else
                                .BenType1 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PrjType1 IsNot Nothing Then
                                .PrjType1 = VBStrToHPStr(PrjType1.PadRight(1), 1).ToCharArray
                            Else
                                .PrjType1 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' VarToCOMP3 gets the digit and decimal counts (5, 2), and COMP3ToVar
                            ' in FromString is called with the same (5, 2). Both sides must agree.
                            .BaseAmt1 = VarToCOMP3(BaseAmt1, 5, 2).ToCharArray
                            ' LimitAmt uses (5, 2) here, not the (9, 2) of the QDBI branch; the
                            ' wider limit is carried by LimitBig below.
                            .LimitAmt1 = VarToCOMP3(LimitAmt1, 5, 2).ToCharArray
                            .ProjAmt1 = VarToCOMP3(ProjAmt1, 5, 2).ToCharArray
                            .BenNo1 = VarToHPUnsignedNum(BenNo1, 2, 0).ToCharArray
                            .VdNo1 = VarToHPUnsignedNum(VdNo1, 4, 0).ToCharArray
                            ' BigLimitOk and LimitBig are written only in this layout. A Nothing
                            ' BigLimitOk goes out as 2 blanks.
                            If BigLimitOk1 IsNot Nothing Then
                                .BigLimitOk1 = VBStrToHPStr(BigLimitOk1.PadRight(2), 2).ToCharArray
                            Else
                                .BigLimitOk1 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' LimitBig uses (9, 2), the same counts the QDBI layout gives
                            ' LimitAmt.
                            .LimitBig1 = VarToCOMP3(LimitBig1, 9, 2).ToCharArray
                            If Rfu1 IsNot Nothing Then
                                ' Rfu shrinks to 14 characters here, and the other three groups
                                ' repeat the same 14.
                                .Rfu1 = VBStrToHPStr(Rfu1.PadRight(14), 14).ToCharArray
                            Else
                                .Rfu1 = VBStrToHPStr(Space(14), 14).ToCharArray
                            End If
                            If Name2 IsNot Nothing Then
                                .Name2 = VBStrToHPStr(Name2.PadRight(8), 8).ToCharArray
                            Else
                                .Name2 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If BenType2 IsNot Nothing Then
                                .BenType2 = VBStrToHPStr(BenType2.PadRight(1), 1).ToCharArray
                            Else
                                .BenType2 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PrjType2 IsNot Nothing Then
                                .PrjType2 = VBStrToHPStr(PrjType2.PadRight(1), 1).ToCharArray
                            Else
                                .PrjType2 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .BaseAmt2 = VarToCOMP3(BaseAmt2, 5, 2).ToCharArray
                            .LimitAmt2 = VarToCOMP3(LimitAmt2, 5, 2).ToCharArray
                            .ProjAmt2 = VarToCOMP3(ProjAmt2, 5, 2).ToCharArray
                            .BenNo2 = VarToHPUnsignedNum(BenNo2, 2, 0).ToCharArray
                            .VdNo2 = VarToHPUnsignedNum(VdNo2, 4, 0).ToCharArray
                            If BigLimitOk2 IsNot Nothing Then
                                .BigLimitOk2 = VBStrToHPStr(BigLimitOk2.PadRight(2), 2).ToCharArray
                            Else
                                .BigLimitOk2 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            .LimitBig2 = VarToCOMP3(LimitBig2, 9, 2).ToCharArray
                            If Rfu2 IsNot Nothing Then
                                .Rfu2 = VBStrToHPStr(Rfu2.PadRight(14), 14).ToCharArray
                            Else
                                .Rfu2 = VBStrToHPStr(Space(14), 14).ToCharArray
                            End If
                            If Name3 IsNot Nothing Then
                                .Name3 = VBStrToHPStr(Name3.PadRight(8), 8).ToCharArray
                            Else
                                .Name3 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If BenType3 IsNot Nothing Then
                                .BenType3 = VBStrToHPStr(BenType3.PadRight(1), 1).ToCharArray
                            Else
                                .BenType3 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PrjType3 IsNot Nothing Then
                                .PrjType3 = VBStrToHPStr(PrjType3.PadRight(1), 1).ToCharArray
                            Else
                                .PrjType3 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .BaseAmt3 = VarToCOMP3(BaseAmt3, 5, 2).ToCharArray
                            .LimitAmt3 = VarToCOMP3(LimitAmt3, 5, 2).ToCharArray
                            .ProjAmt3 = VarToCOMP3(ProjAmt3, 5, 2).ToCharArray
                            .BenNo3 = VarToHPUnsignedNum(BenNo3, 2, 0).ToCharArray
                            .VdNo3 = VarToHPUnsignedNum(VdNo3, 4, 0).ToCharArray
                            If BigLimitOk3 IsNot Nothing Then
                                .BigLimitOk3 = VBStrToHPStr(BigLimitOk3.PadRight(2), 2).ToCharArray
                            Else
                                .BigLimitOk3 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            .LimitBig3 = VarToCOMP3(LimitBig3, 9, 2).ToCharArray
                            If Rfu3 IsNot Nothing Then
                                .Rfu3 = VBStrToHPStr(Rfu3.PadRight(14), 14).ToCharArray
                            Else
                                .Rfu3 = VBStrToHPStr(Space(14), 14).ToCharArray
                            End If
                            If Name4 IsNot Nothing Then
                                .Name4 = VBStrToHPStr(Name4.PadRight(8), 8).ToCharArray
                            Else
                                .Name4 = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If BenType4 IsNot Nothing Then
                                .BenType4 = VBStrToHPStr(BenType4.PadRight(1), 1).ToCharArray
                            Else
                                .BenType4 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PrjType4 IsNot Nothing Then
                                .PrjType4 = VBStrToHPStr(PrjType4.PadRight(1), 1).ToCharArray
                            Else
                                .PrjType4 = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .BaseAmt4 = VarToCOMP3(BaseAmt4, 5, 2).ToCharArray
                            .LimitAmt4 = VarToCOMP3(LimitAmt4, 5, 2).ToCharArray
                            .ProjAmt4 = VarToCOMP3(ProjAmt4, 5, 2).ToCharArray
                            .BenNo4 = VarToHPUnsignedNum(BenNo4, 2, 0).ToCharArray
                            .VdNo4 = VarToHPUnsignedNum(VdNo4, 4, 0).ToCharArray
                            If BigLimitOk4 IsNot Nothing Then
                                .BigLimitOk4 = VBStrToHPStr(BigLimitOk4.PadRight(2), 2).ToCharArray
                            Else
                                .BigLimitOk4 = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            .LimitBig4 = VarToCOMP3(LimitBig4, 9, 2).ToCharArray
                            If Rfu4 IsNot Nothing Then
                                .Rfu4 = VBStrToHPStr(Rfu4.PadRight(14), 14).ToCharArray
                            Else
                                .Rfu4 = VBStrToHPStr(Space(14), 14).ToCharArray
                            End If
                            If AuditId IsNot Nothing Then
                                .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4).ToCharArray
                            Else
                                .AuditId = VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' VBDateToCOMP and VarToCOMP are paired with COMPToVBDate and
                            ' COMPToVar in FromString. AuditTime is given 8 digits and 0 decimals.
                            .AuditDate = VBDateToCOMP(AuditDate).ToCharArray
                            .AuditTime = VarToCOMP(AuditTime, 8, 0).ToCharArray
                        End With
                        ' Returns the text of the HP scratch record. sHPInt keeps these values
                        ' after the call.
                        Return sHPInt.AsString
                    Catch ex As System.Exception
                        ' This is the same handling as the QDBI branch: a dialog, then an
                        ' ApplicationException with the details as text.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Reads one RATE back from the fixed-width text AsString writes, each field with the
        ''' converter that matches how that layout wrote it. The QDBI layout has no BigLimitOk or
        ''' LimitBig, so those stay unset when it is read.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As RATE
            ' The Try covers both the parsing and the field copying, so a bad string in either
            ' layout surfaces as the ApplicationException raised below.
            Try
                ' The result is a new value, so the fields of Me are left unchanged.
                Dim ReturnValue As New RATE(Nothing)
                ' The layout is chosen by the same trimmed, upper-cased test as AsString, so text
                ' must be read with the format string it was written with. QDBI text read in the
                ' Case Else branch goes through the HP widths.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Parsing stores its result back into the sQDBIInt field, replacing
                        ' whatever the last AsString call left there. The fields are then copied
                        ' out of it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With ReturnValue
                            ' DiNo was widened to 3 with "0" on the left and FyNo written as a 4-digit
                            ' year, so both are narrowed back to the 2 characters the HP layout holds.
                            .DiNo = DeflateString(sQDBIInt.DiNo, 2, "0", True)
                            .FyNo = QDBIYearToVBStr(sQDBIInt.FyNo, "XX")
                            ' RecType is 2 characters in both layouts and is read the same way in
                            ' both branches.
                            .RecType = HPStrToVBStr(sQDBIInt.RecType)
                            ' Unsigned numbers are read with only the decimal count, 0 here. The
                            ' 6-digit width used when writing is not passed back.
                            .SeqNo = HPUnsignedNumToVar(sQDBIInt.SeqNo, 0)
                            .Name1 = HPStrToVBStr(sQDBIInt.Name1)
                            .BenType1 = HPStrToVBStr(sQDBIInt.BenType1)
                            .PrjType1 = HPStrToVBStr(sQDBIInt.PrjType1)
                            ' QDBISignedNumToVar is the counterpart of VarToQDBISignedNum and gets
                            ' the same 2 decimals for BaseAmt, LimitAmt and ProjAmt in every
                            ' group.
                            .BaseAmt1 = QDBISignedNumToVar(sQDBIInt.BaseAmt1, 2)
                            .LimitAmt1 = QDBISignedNumToVar(sQDBIInt.LimitAmt1, 2)
                            .ProjAmt1 = QDBISignedNumToVar(sQDBIInt.ProjAmt1, 2)
                            .BenNo1 = HPUnsignedNumToVar(sQDBIInt.BenNo1, 0)
                            .VdNo1 = HPUnsignedNumToVar(sQDBIInt.VdNo1, 0)
                            ' Rfu is read from its 20-character QDBI field.
                            .Rfu1 = HPStrToVBStr(sQDBIInt.Rfu1)
                            .Name2 = HPStrToVBStr(sQDBIInt.Name2)
                            .BenType2 = HPStrToVBStr(sQDBIInt.BenType2)
                            .PrjType2 = HPStrToVBStr(sQDBIInt.PrjType2)
                            .BaseAmt2 = QDBISignedNumToVar(sQDBIInt.BaseAmt2, 2)
                            .LimitAmt2 = QDBISignedNumToVar(sQDBIInt.LimitAmt2, 2)
                            .ProjAmt2 = QDBISignedNumToVar(sQDBIInt.ProjAmt2, 2)
                            .BenNo2 = HPUnsignedNumToVar(sQDBIInt.BenNo2, 0)
                            .VdNo2 = HPUnsignedNumToVar(sQDBIInt.VdNo2, 0)
                            .Rfu2 = HPStrToVBStr(sQDBIInt.Rfu2)
                            .Name3 = HPStrToVBStr(sQDBIInt.Name3)
                            .BenType3 = HPStrToVBStr(sQDBIInt.BenType3)
                            .PrjType3 = HPStrToVBStr(sQDBIInt.PrjType3)
                            .BaseAmt3 = QDBISignedNumToVar(sQDBIInt.BaseAmt3, 2)
                            .LimitAmt3 = QDBISignedNumToVar(sQDBIInt.LimitAmt3, 2)
                            .ProjAmt3 = QDBISignedNumToVar(sQDBIInt.ProjAmt3, 2)
                            .BenNo3 = HPUnsignedNumToVar(sQDBIInt.BenNo3, 0)
                            .VdNo3 = HPUnsignedNumToVar(sQDBIInt.VdNo3, 0)
                            .Rfu3 = HPStrToVBStr(sQDBIInt.Rfu3)
                            .Name4 = HPStrToVBStr(sQDBIInt.Name4)
                            .BenType4 = HPStrToVBStr(sQDBIInt.BenType4)
                            .PrjType4 = HPStrToVBStr(sQDBIInt.PrjType4)
                            .BaseAmt4 = QDBISignedNumToVar(sQDBIInt.BaseAmt4, 2)
                            .LimitAmt4 = QDBISignedNumToVar(sQDBIInt.LimitAmt4, 2)
                            .ProjAmt4 = QDBISignedNumToVar(sQDBIInt.ProjAmt4, 2)
                            .BenNo4 = HPUnsignedNumToVar(sQDBIInt.BenNo4, 0)
                            .VdNo4 = HPUnsignedNumToVar(sQDBIInt.VdNo4, 0)
                            .Rfu4 = HPStrToVBStr(sQDBIInt.Rfu4)
                            ' AuditId comes back from its 8-character QDBI field.
                            .AuditId = HPStrToVBStr(sQDBIInt.AuditId)
                            ' HPUnsignedNumToVBDate is paired with the VBDateToHPUnsignedNum that
                            ' wrote the date. The audit time below is read with 0 decimals.
                            .AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                            .AuditTime = HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                        End With
                    ' For HP text, each field is read with the converter and sizes that the Case
                    ' Else branch of AsString used to write it.
                    Case Else
                        ' As in the QDBI branch, the parsed record replaces the sHPInt field
                        ' before its fields are copied out.
                        sHPInt = sHPInt.FromString(str)
                        With ReturnValue
                            ' DiNo and FyNo are 2-character text in this layout, so no
                            ' DeflateString or year conversion is applied.
                            .DiNo = HPStrToVBStr(sHPInt.DiNo)
                            .FyNo = HPStrToVBStr(sHPInt.FyNo)
                            .RecType = HPStrToVBStr(sHPInt.RecType)
                            .SeqNo = HPUnsignedNumToVar(sHPInt.SeqNo, 0)
                            .Name1 = HPStrToVBStr(sHPInt.Name1)
                            .BenType1 = HPStrToVBStr(sHPInt.BenType1)
                            .PrjType1 = HPStrToVBStr(sHPInt.PrjType1)
                            ' COMP3ToVar takes both counts, unlike the QDBI signed reader, and its
                            ' (5, 2) must match VarToCOMP3 in AsString.
                            .BaseAmt1 = COMP3ToVar(sHPInt.BaseAmt1, 5, 2)
                            .LimitAmt1 = COMP3ToVar(sHPInt.LimitAmt1, 5, 2)
                            .ProjAmt1 = COMP3ToVar(sHPInt.ProjAmt1, 5, 2)
                            .BenNo1 = HPUnsignedNumToVar(sHPInt.BenNo1, 0)
                            .VdNo1 = HPUnsignedNumToVar(sHPInt.VdNo1, 0)
                            .BigLimitOk1 = HPStrToVBStr(sHPInt.BigLimitOk1)
                            ' LimitBig is read with (9, 2), the same counts VarToCOMP3 used for it
                            ' in AsString.
                            .LimitBig1 = COMP3ToVar(sHPInt.LimitBig1, 9, 2)
                            .Rfu1 = HPStrToVBStr(sHPInt.Rfu1)
                            .Name2 = HPStrToVBStr(sHPInt.Name2)
                            .BenType2 = HPStrToVBStr(sHPInt.BenType2)
                            .PrjType2 = HPStrToVBStr(sHPInt.PrjType2)
                            .BaseAmt2 = COMP3ToVar(sHPInt.BaseAmt2, 5, 2)
                            .LimitAmt2 = COMP3ToVar(sHPInt.LimitAmt2, 5, 2)
                            .ProjAmt2 = COMP3ToVar(sHPInt.ProjAmt2, 5, 2)
                            .BenNo2 = HPUnsignedNumToVar(sHPInt.BenNo2, 0)
                            .VdNo2 = HPUnsignedNumToVar(sHPInt.VdNo2, 0)
                            .BigLimitOk2 = HPStrToVBStr(sHPInt.BigLimitOk2)
                            .LimitBig2 = COMP3ToVar(sHPInt.LimitBig2, 9, 2)
                            .Rfu2 = HPStrToVBStr(sHPInt.Rfu2)
                            .Name3 = HPStrToVBStr(sHPInt.Name3)
                            .BenType3 = HPStrToVBStr(sHPInt.BenType3)
                            .PrjType3 = HPStrToVBStr(sHPInt.PrjType3)
                            .BaseAmt3 = COMP3ToVar(sHPInt.BaseAmt3, 5, 2)
                            .LimitAmt3 = COMP3ToVar(sHPInt.LimitAmt3, 5, 2)
                            .ProjAmt3 = COMP3ToVar(sHPInt.ProjAmt3, 5, 2)
                            .BenNo3 = HPUnsignedNumToVar(sHPInt.BenNo3, 0)
                            .VdNo3 = HPUnsignedNumToVar(sHPInt.VdNo3, 0)
                            .BigLimitOk3 = HPStrToVBStr(sHPInt.BigLimitOk3)
                            .LimitBig3 = COMP3ToVar(sHPInt.LimitBig3, 9, 2)
                            .Rfu3 = HPStrToVBStr(sHPInt.Rfu3)
                            .Name4 = HPStrToVBStr(sHPInt.Name4)
                            .BenType4 = HPStrToVBStr(sHPInt.BenType4)
                            .PrjType4 = HPStrToVBStr(sHPInt.PrjType4)
                            .BaseAmt4 = COMP3ToVar(sHPInt.BaseAmt4, 5, 2)
                            .LimitAmt4 = COMP3ToVar(sHPInt.LimitAmt4, 5, 2)
                            .ProjAmt4 = COMP3ToVar(sHPInt.ProjAmt4, 5, 2)
                            .BenNo4 = HPUnsignedNumToVar(sHPInt.BenNo4, 0)
                            .VdNo4 = HPUnsignedNumToVar(sHPInt.VdNo4, 0)
                            .BigLimitOk4 = HPStrToVBStr(sHPInt.BigLimitOk4)
                            .LimitBig4 = COMP3ToVar(sHPInt.LimitBig4, 9, 2)
                            .Rfu4 = HPStrToVBStr(sHPInt.Rfu4)
                            .AuditId = HPStrToVBStr(sHPInt.AuditId)
                            ' COMPToVBDate and COMPToVar are paired with VBDateToCOMP and
                            ' VarToCOMP in AsString. COMPToVar gets the decimal count 0.
                            .AuditDate = COMPToVBDate(sHPInt.AuditDate)
                            .AuditTime = COMPToVar(sHPInt.AuditTime, 0)
                        End With
                End Select
                Return ReturnValue
            Catch ex As System.Exception
                ' This is the same dialog-then-throw handling as AsString, with FromString named
                ' in the text so the two can be told apart.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        'IMasterfileRetriever
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' obj is not read. The text always comes from this RATE, through the same layout
            ' switch as AsString.
            Return Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' RATE is a structure, so returning it as IMasterfileRetriever boxes the new RATE. A
        ''' caller must cast it back to RATE to reach its fields, and that cast yields a copy.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' Returns a new RATE built from str. This value is not changed.
            Return Me.FromString(str, DataFormatString)
        End Function
#End Region

#Region "Misc Functions"

#End Region


#Region "Properties"

#Region "Constructors"


#End Region

#End Region

#Region "Standard Methods Section - DO NOT DELETE"


#End Region

#Region "Custom Methods Section"

#End Region

#Region "Custom Find Methods Section"

#End Region

#Region "Custom Start Methods Section"

#End Region

#Region "Custom Click Methods Section"

#End Region

#Region "Custom Read Methods Section"


#End Region

    End Structure

End Class
