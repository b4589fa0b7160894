Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.TELTANOREnumerations


Partial Public Class GLDSYS
    Partial Public Structure D_CONVERSION_DET
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Serializes the current field values into one fixed-width record text. The format name
        ''' picks the layout: "QDBI" fills sQDBIInt, anything else fills sHPInt, and the chosen
        ''' layout's own AsString then turns its marshaled bytes into the returned text. Each text
        ''' field in both branches follows the same pattern: pad the value to the layout width,
        ''' substitute spaces when it is Nothing, then hand it to a converter that writes that
        ''' layout's encoding.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' FromString uses the same Trim and UCase normalization, so a name that writes QDBI
            ' here also reads QDBI there. A Nothing format name compares as an empty string in
            ' Visual Basic and lands in Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Every field of QDBIStruct is assigned below before serializing, so no
                        ' value left in sQDBIInt by an earlier call reaches the output. A field
                        ' added to the layout needs its own assignment here.
                        With sQDBIInt
                            ' In every text field, PadRight fills a short value with trailing
                            ' spaces up to the layout width, and Nothing is replaced by the same
                            ' number of spaces, so the converter always receives at least that
                            ' width. PadRight never shortens, so a longer value is passed on at
                            ' full length.
                            If DcdDiNo IsNot Nothing Then
                                ' QDBI stores this field 3 wide and runs it through InflateString
                                ' with "0", whereas HP writes it as plain 2-wide text. FromString
                                ' reads it back with DeflateString to width 2, so the widths on
                                ' both sides must be changed together.
                                .DcdDiNo = InflateString(DcdDiNo.PadRight(3), 3, "0", False)
                            Else
                                .DcdDiNo = InflateString(Space(3), 3, "0", False)
                            End If
                            If DcdYrNo IsNot Nothing Then
                                ' The year is 4 wide here and uses the "XXXX" pattern. FromString
                                ' reads it back with QDBIYearToVBStr and "XX", so changing either
                                ' pattern changes how the year round-trips.
                                .DcdYrNo = VBStrToQDBIYear(DcdYrNo.PadRight(4), "XXXX")
                            Else
                                .DcdYrNo = VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            If DcdCnvId IsNot Nothing Then
                                .DcdCnvId = VBStrToHPStr(DcdCnvId.PadRight(6), 6)
                            Else
                                .DcdCnvId = VBStrToHPStr(Space(6), 6)
                            End If
                            ' Account class is 50 wide in QDBI against 40 in HP. The padding width
                            ' and the converter argument both carry 50 and must match the layout's
                            ' SizeConst of 50.
                            If DcdAcctclass IsNot Nothing Then
                                .DcdAcctclass = VBStrToHPStr(DcdAcctclass.PadRight(50), 50)
                            Else
                                .DcdAcctclass = VBStrToHPStr(Space(50), 50)
                            End If
                            If DcdAction IsNot Nothing Then
                                .DcdAction = VBStrToHPStr(DcdAction.PadRight(1), 1)
                            Else
                                .DcdAction = VBStrToHPStr(Space(1), 1)
                            End If
                            If DcdAmtRule IsNot Nothing Then
                                .DcdAmtRule = VBStrToHPStr(DcdAmtRule.PadRight(1), 1)
                            Else
                                .DcdAmtRule = VBStrToHPStr(Space(1), 1)
                            End If
                            If DcdRfuFlag2 IsNot Nothing Then
                                .DcdRfuFlag2 = VBStrToHPStr(DcdRfuFlag2.PadRight(2), 2)
                            Else
                                .DcdRfuFlag2 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' DcdToAcctclass, like DcdToRfuFlag and DcdToPercent below, is read at
                            ' indexes 0 to 5 and mapped to the layout's _1 to _6 fields. If the
                            ' array is Nothing or has fewer than six elements, the indexing throws
                            ' and the Catch below reports it. A Nothing element only becomes
                            ' spaces.
                            If DcdToAcctclass(0) IsNot Nothing Then
                                .DcdToAcctclass_1 = VBStrToHPStr(DcdToAcctclass(0).PadRight(50), 50)
                            Else
                                .DcdToAcctclass_1 = VBStrToHPStr(Space(50), 50)
                            End If
                            If DcdToAcctclass(1) IsNot Nothing Then
                                .DcdToAcctclass_2 = VBStrToHPStr(DcdToAcctclass(1).PadRight(50), 50)
                            Else
                                .DcdToAcctclass_2 = VBStrToHPStr(Space(50), 50)
                            End If
                            If DcdToAcctclass(2) IsNot Nothing Then
                                .DcdToAcctclass_3 = VBStrToHPStr(DcdToAcctclass(2).PadRight(50), 50)
                            Else
                                .DcdToAcctclass_3 = VBStrToHPStr(Space(50), 50)
                            End If
                            If DcdToAcctclass(3) IsNot Nothing Then
                                .DcdToAcctclass_4 = VBStrToHPStr(DcdToAcctclass(3).PadRight(50), 50)
                            Else
                                .DcdToAcctclass_4 = VBStrToHPStr(Space(50), 50)
                            End If
                            If DcdToAcctclass(4) IsNot Nothing Then
                                .DcdToAcctclass_5 = VBStrToHPStr(DcdToAcctclass(4).PadRight(50), 50)
                            Else
                                .DcdToAcctclass_5 = VBStrToHPStr(Space(50), 50)
                            End If
                            If DcdToAcctclass(5) IsNot Nothing Then
                                .DcdToAcctclass_6 = VBStrToHPStr(DcdToAcctclass(5).PadRight(50), 50)
                            Else
                                .DcdToAcctclass_6 = VBStrToHPStr(Space(50), 50)
                            End If
                            ' Percent elements get no Nothing check, and each value goes straight
                            ' to the signed-number converter with 3 and 4. FromString reads these
                            ' back with QDBISignedNumToVar and 4, so the decimal count must stay
                            ' the same on both sides. The QDBI field is 8 wide, against 4 packed
                            ' bytes in HP.
                            .DcdToPercent_1 = VarToQDBISignedNum(DcdToPercent(0), 3, 4)
                            .DcdToPercent_2 = VarToQDBISignedNum(DcdToPercent(1), 3, 4)
                            .DcdToPercent_3 = VarToQDBISignedNum(DcdToPercent(2), 3, 4)
                            .DcdToPercent_4 = VarToQDBISignedNum(DcdToPercent(3), 3, 4)
                            .DcdToPercent_5 = VarToQDBISignedNum(DcdToPercent(4), 3, 4)
                            .DcdToPercent_6 = VarToQDBISignedNum(DcdToPercent(5), 3, 4)
                            ' Flags are 2 wide in both layouts, so these six blocks are identical
                            ' to their HP counterparts.
                            If DcdToRfuFlag(0) IsNot Nothing Then
                                .DcdToRfuFlag_1 = VBStrToHPStr(DcdToRfuFlag(0).PadRight(2), 2)
                            Else
                                .DcdToRfuFlag_1 = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdToRfuFlag(1) IsNot Nothing Then
                                .DcdToRfuFlag_2 = VBStrToHPStr(DcdToRfuFlag(1).PadRight(2), 2)
                            Else
                                .DcdToRfuFlag_2 = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdToRfuFlag(2) IsNot Nothing Then
                                .DcdToRfuFlag_3 = VBStrToHPStr(DcdToRfuFlag(2).PadRight(2), 2)
                            Else
                                .DcdToRfuFlag_3 = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdToRfuFlag(3) IsNot Nothing Then
                                .DcdToRfuFlag_4 = VBStrToHPStr(DcdToRfuFlag(3).PadRight(2), 2)
                            Else
                                .DcdToRfuFlag_4 = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdToRfuFlag(4) IsNot Nothing Then
                                .DcdToRfuFlag_5 = VBStrToHPStr(DcdToRfuFlag(4).PadRight(2), 2)
                            Else
                                .DcdToRfuFlag_5 = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdToRfuFlag(5) IsNot Nothing Then
                                .DcdToRfuFlag_6 = VBStrToHPStr(DcdToRfuFlag(5).PadRight(2), 2)
                            Else
                                .DcdToRfuFlag_6 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' The audit id is 8 wide in QDBI and only 4 in HP.
                            If DcdAuditId IsNot Nothing Then
                                .DcdAuditId = VBStrToHPStr(DcdAuditId.PadRight(8), 8)
                            Else
                                .DcdAuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            ' Date and time are written as unsigned numeric text, each 8 wide in
                            ' the QDBI layout. FromString reads them with HPUnsignedNumToVBDate
                            ' and HPUnsignedNumToVar, the readers that pair with these writers.
                            .DcdAuditDate = VBDateToHPUnsignedNum(DcdAuditDate)
                            ' The time has no Nothing check. The 0 here matches the 0 passed on
                            ' read, where the result is then narrowed with CInt.
                            .DcdAuditTime = VarToHPUnsignedNum(DcdAuditTime, 8, 0)
                            ' The result is set only here, after every field is written. If any
                            ' earlier step throws, control goes to the Catch and this assignment
                            ' never runs.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch e As Exception
                        ' A failure inside sQDBIInt.AsString is already an ApplicationException
                        ' that has shown its own message box. This Catch catches it again, so one
                        ' failure can show two boxes and yield a message that embeds the inner
                        ' one.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
                ' HP is the default branch. It writes three fields that QDBI lacks, DistNo, YearNo
                ' and ConvId, alongside DiNo, YrNo and CnvId.
                Case Else
                    Try
                        ' All 31 fields of HPStruct are assigned below, so nothing from an earlier
                        ' use of sHPInt is carried into the record.
                        With sHPInt
                            ' DiNo and YrNo are plain 2-wide text here, without the inflate and
                            ' year conversions that the QDBI branch applies.
                            If DcdDiNo IsNot Nothing Then
                                .DcdDiNo = VBStrToHPStr(DcdDiNo.PadRight(2), 2)
                            Else
                                .DcdDiNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdYrNo IsNot Nothing Then
                                .DcdYrNo = VBStrToHPStr(DcdYrNo.PadRight(2), 2)
                            Else
                                .DcdYrNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdCnvId IsNot Nothing Then
                                .DcdCnvId = VBStrToHPStr(DcdCnvId.PadRight(6), 6)
                            Else
                                .DcdCnvId = VBStrToHPStr(Space(6), 6)
                            End If
                            ' The QDBI branch never writes these three fields, and FromString's
                            ' QDBI branch never sets them. Their values therefore survive a round
                            ' trip only through HP records.
                            If DcdDistNo IsNot Nothing Then
                                .DcdDistNo = VBStrToHPStr(DcdDistNo.PadRight(2), 2)
                            Else
                                .DcdDistNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdYearNo IsNot Nothing Then
                                .DcdYearNo = VBStrToHPStr(DcdYearNo.PadRight(2), 2)
                            Else
                                .DcdYearNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdConvId IsNot Nothing Then
                                .DcdConvId = VBStrToHPStr(DcdConvId.PadRight(6), 6)
                            Else
                                .DcdConvId = VBStrToHPStr(Space(6), 6)
                            End If
                            If DcdAcctclass IsNot Nothing Then
                                ' At 40 wide, a value that fits QDBI's 50 is still passed at full
                                ' length, because PadRight only lengthens. What happens to the
                                ' extra characters depends on VBStrToHPStr and its width argument.
                                .DcdAcctclass = VBStrToHPStr(DcdAcctclass.PadRight(40), 40)
                            Else
                                .DcdAcctclass = VBStrToHPStr(Space(40), 40)
                            End If
                            If DcdAction IsNot Nothing Then
                                .DcdAction = VBStrToHPStr(DcdAction.PadRight(1), 1)
                            Else
                                .DcdAction = VBStrToHPStr(Space(1), 1)
                            End If
                            If DcdAmtRule IsNot Nothing Then
                                .DcdAmtRule = VBStrToHPStr(DcdAmtRule.PadRight(1), 1)
                            Else
                                .DcdAmtRule = VBStrToHPStr(Space(1), 1)
                            End If
                            If DcdRfuFlag2 IsNot Nothing Then
                                .DcdRfuFlag2 = VBStrToHPStr(DcdRfuFlag2.PadRight(2), 2)
                            Else
                                .DcdRfuFlag2 = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdToAcctclass(0) IsNot Nothing Then
                                .DcdToAcctclass_1 = VBStrToHPStr(DcdToAcctclass(0).PadRight(40), 40)
                            Else
                                .DcdToAcctclass_1 = VBStrToHPStr(Space(40), 40)
                            End If
                            If DcdToAcctclass(1) IsNot Nothing Then
                                .DcdToAcctclass_2 = VBStrToHPStr(DcdToAcctclass(1).PadRight(40), 40)
                            Else
                                .DcdToAcctclass_2 = VBStrToHPStr(Space(40), 40)
                            End If
                            If DcdToAcctclass(2) IsNot Nothing Then
                                .DcdToAcctclass_3 = VBStrToHPStr(DcdToAcctclass(2).PadRight(40), 40)
                            Else
                                .DcdToAcctclass_3 = VBStrToHPStr(Space(40), 40)
                            End If
                            If DcdToAcctclass(3) IsNot Nothing Then
                                .DcdToAcctclass_4 = VBStrToHPStr(DcdToAcctclass(3).PadRight(40), 40)
                            Else
                                .DcdToAcctclass_4 = VBStrToHPStr(Space(40), 40)
                            End If
                            If DcdToAcctclass(4) IsNot Nothing Then
                                .DcdToAcctclass_5 = VBStrToHPStr(DcdToAcctclass(4).PadRight(40), 40)
                            Else
                                .DcdToAcctclass_5 = VBStrToHPStr(Space(40), 40)
                            End If
                            If DcdToAcctclass(5) IsNot Nothing Then
                                .DcdToAcctclass_6 = VBStrToHPStr(DcdToAcctclass(5).PadRight(40), 40)
                            Else
                                .DcdToAcctclass_6 = VBStrToHPStr(Space(40), 40)
                            End If
                            ' HP stores percents as 4-byte packed decimal through VarToCOMP3. The
                            ' 3 and 4 here are the same digit arguments COMP3ToVar uses in
                            ' FromString, so they must change together.
                            .DcdToPercent_1 = VarToCOMP3(DcdToPercent(0), 3, 4)
                            .DcdToPercent_2 = VarToCOMP3(DcdToPercent(1), 3, 4)
                            .DcdToPercent_3 = VarToCOMP3(DcdToPercent(2), 3, 4)
                            .DcdToPercent_4 = VarToCOMP3(DcdToPercent(3), 3, 4)
                            .DcdToPercent_5 = VarToCOMP3(DcdToPercent(4), 3, 4)
                            .DcdToPercent_6 = VarToCOMP3(DcdToPercent(5), 3, 4)
                            If DcdToRfuFlag(0) IsNot Nothing Then
                                .DcdToRfuFlag_1 = VBStrToHPStr(DcdToRfuFlag(0).PadRight(2), 2)
                            Else
                                .DcdToRfuFlag_1 = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdToRfuFlag(1) IsNot Nothing Then
                                .DcdToRfuFlag_2 = VBStrToHPStr(DcdToRfuFlag(1).PadRight(2), 2)
                            Else
                                .DcdToRfuFlag_2 = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdToRfuFlag(2) IsNot Nothing Then
                                .DcdToRfuFlag_3 = VBStrToHPStr(DcdToRfuFlag(2).PadRight(2), 2)
                            Else
                                .DcdToRfuFlag_3 = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdToRfuFlag(3) IsNot Nothing Then
                                .DcdToRfuFlag_4 = VBStrToHPStr(DcdToRfuFlag(3).PadRight(2), 2)
                            Else
                                .DcdToRfuFlag_4 = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdToRfuFlag(4) IsNot Nothing Then
                                .DcdToRfuFlag_5 = VBStrToHPStr(DcdToRfuFlag(4).PadRight(2), 2)
                            Else
                                .DcdToRfuFlag_5 = VBStrToHPStr(Space(2), 2)
                            End If
                            If DcdToRfuFlag(5) IsNot Nothing Then
                                .DcdToRfuFlag_6 = VBStrToHPStr(DcdToRfuFlag(5).PadRight(2), 2)
                            Else
                                .DcdToRfuFlag_6 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' The audit id is half the QDBI width here, 4 against 8.
                            If DcdAuditId IsNot Nothing Then
                                .DcdAuditId = VBStrToHPStr(DcdAuditId.PadRight(4), 4)
                            Else
                                .DcdAuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            ' HP writes the audit date and time through COMP converters into
                            ' 4-byte fields, where QDBI used 8-character unsigned text. FromString
                            ' reverses them with COMPToVBDate and COMPToVar.
                            .DcdAuditDate = VBDateToCOMP(DcdAuditDate)
                            .DcdAuditTime = VarToCOMP(DcdAuditTime, 8, 0)
                            ' The length of the returned text comes from Marshal.SizeOf of
                            ' HPStruct, which its SizeConst values fix. It does not depend on the
                            ' lengths of the strings assigned above.
                            AsString = sHPInt.AsString
                        End With
                    Catch e As Exception
                        ' This handler mirrors the QDBI one. Its text names the public AsString,
                        ' which sets it apart from the inner layout's "Internal AsString" message
                        ' that may be nested inside it.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure

End Class
