' Builds a fixed-width record string from the WHOUSE_SITE fields in one of two layouts, chosen by
' the format name passed to AsString: "QDBI" or any other value, which gets the HP layout. Each
' layout copies the structure's own fields into its own intermediate record, sQDBIInt or sHPInt,
' converting every field to a set width, and then returns that record's AsString. A string field
' that is Nothing is written as spaces of the field's width, so missing values keep their column
' slot and every later column stays aligned. Dates and the time stamp go through numeric
' converters that differ between the two layouts. Any exception during the conversion shows a
' message box and is then rethrown as an ApplicationException that carries the original message
' and stack trace.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class STRSYS

    Partial Public Structure WHOUSE_SITE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Writes the structure as a properly formatted string value
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Only assigned at the end of a Try block that succeeded, so the Return below is
            ' reached with a value only when conversion finished without throwing.
            Dim sResult As String
            ' Makes the layout choice ignore case and surrounding blanks, for example " qdbi "
            ' becomes "QDBI" and selects the first branch.
            Dim selectDataFormatString As String = Trim(UCase(DataFormatString))
            Select Case selectDataFormatString
                ' The QDBI layout uses a 3-wide DiNo, a 4-wide year and 8-wide operator ids, and
                ' it has no DistNo, WhouseNo, YearNo or Rfu columns.
                Case "QDBI"
                    Try
                        ' Every member of sQDBIInt is overwritten below, so values left from an
                        ' earlier call are not carried into the result.
                        With sQDBIInt
                            ' PadRight only lengthens the string, so a value shorter than 3
                            ' characters is padded with spaces and then passed to InflateString
                            ' with width 3 and the fill character "0".
                            If DiNo IsNot Nothing Then
                                .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False)
                            Else
                                .DiNo = InflateString(Space(3), 3, "0", False)
                            End If
                            ' Same pattern used for each string field: "A" becomes "A " by
                            ' PadRight(2) and is then converted at width 2, while Nothing becomes
                            ' Space(2).
                            If WhNo IsNot Nothing Then
                                .WhNo = VBStrToHPStr(WhNo.PadRight(2), 2)
                            Else
                                .WhNo = VBStrToHPStr(Space(2), 2)
                            End If
                            ' The year is 4 wide in this layout and goes through VBStrToQDBIYear
                            ' with the pattern "XXXX" instead of the plain string converter.
                            If YrNo IsNot Nothing Then
                                .YrNo = VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
                            Else
                                .YrNo = VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            If SiNo IsNot Nothing Then
                                .SiNo = VBStrToHPStr(SiNo.PadRight(4), 4)
                            Else
                                .SiNo = VBStrToHPStr(Space(4), 4)
                            End If
                            If RoutingCode IsNot Nothing Then
                                .RoutingCode = VBStrToHPStr(RoutingCode.PadRight(4), 4)
                            Else
                                .RoutingCode = VBStrToHPStr(Space(4), 4)
                            End If
                            If StopNumber IsNot Nothing Then
                                .StopNumber = VBStrToHPStr(StopNumber.PadRight(4), 4)
                            Else
                                .StopNumber = VBStrToHPStr(Space(4), 4)
                            End If
                            If Level1Flag IsNot Nothing Then
                                .Level1Flag = VBStrToHPStr(Level1Flag.PadRight(2), 2)
                            Else
                                .Level1Flag = VBStrToHPStr(Space(2), 2)
                            End If
                            If Level2Flag IsNot Nothing Then
                                .Level2Flag = VBStrToHPStr(Level2Flag.PadRight(2), 2)
                            Else
                                .Level2Flag = VBStrToHPStr(Space(2), 2)
                            End If
                            If Level3Flag IsNot Nothing Then
                                .Level3Flag = VBStrToHPStr(Level3Flag.PadRight(2), 2)
                            Else
                                .Level3Flag = VBStrToHPStr(Space(2), 2)
                            End If

                            ' FrObject and ToObject are read as four-slot arrays, indexes 0 to 3,
                            ' mapped to the numbered members _1 to _4. If either array is Nothing,
                            ' or has fewer than four slots, the indexing throws and the Catch
                            ' below reports it.
                            If FrObject(0) IsNot Nothing Then
                                .FrObject_1 = VBStrToHPStr(FrObject(0).PadRight(8), 8)
                            Else
                                .FrObject_1 = VBStrToHPStr(Space(8), 8)
                            End If
                            If FrObject(1) IsNot Nothing Then
                                .FrObject_2 = VBStrToHPStr(FrObject(1).PadRight(8), 8)
                            Else
                                .FrObject_2 = VBStrToHPStr(Space(8), 8)
                            End If
                            If FrObject(2) IsNot Nothing Then
                                .FrObject_3 = VBStrToHPStr(FrObject(2).PadRight(8), 8)
                            Else
                                .FrObject_3 = VBStrToHPStr(Space(8), 8)
                            End If
                            If FrObject(3) IsNot Nothing Then
                                .FrObject_4 = VBStrToHPStr(FrObject(3).PadRight(8), 8)
                            Else
                                .FrObject_4 = VBStrToHPStr(Space(8), 8)
                            End If
                            If ToObject(0) IsNot Nothing Then
                                .ToObject_1 = VBStrToHPStr(ToObject(0).PadRight(8), 8)
                            Else
                                .ToObject_1 = VBStrToHPStr(Space(8), 8)
                            End If
                            If ToObject(1) IsNot Nothing Then
                                .ToObject_2 = VBStrToHPStr(ToObject(1).PadRight(8), 8)
                            Else
                                .ToObject_2 = VBStrToHPStr(Space(8), 8)
                            End If
                            If ToObject(2) IsNot Nothing Then
                                .ToObject_3 = VBStrToHPStr(ToObject(2).PadRight(8), 8)
                            Else
                                .ToObject_3 = VBStrToHPStr(Space(8), 8)
                            End If
                            If ToObject(3) IsNot Nothing Then
                                .ToObject_4 = VBStrToHPStr(ToObject(3).PadRight(8), 8)
                            Else
                                .ToObject_4 = VBStrToHPStr(Space(8), 8)
                            End If
                            If GlMode IsNot Nothing Then
                                .GlMode = VBStrToHPStr(GlMode.PadRight(2), 2)
                            Else
                                .GlMode = VBStrToHPStr(Space(2), 2)
                            End If
                            ' In this layout dates are written with the HP unsigned-number
                            ' converter, while the other branch uses VBDateToCOMP for the same
                            ' fields.
                            .DateAdded = VBDateToHPUnsignedNum(DateAdded)
                            .DateChged = VBDateToHPUnsignedNum(DateChged)
                            ' Operator ids take 8 characters here, twice the 4-character width
                            ' used in the HP layout.
                            If OprIdAdd IsNot Nothing Then
                                .OprIdAdd = VBStrToHPStr(OprIdAdd.PadRight(8), 8)
                            Else
                                .OprIdAdd = VBStrToHPStr(Space(8), 8)
                            End If
                            If OprIdChg IsNot Nothing Then
                                .OprIdChg = VBStrToHPStr(OprIdChg.PadRight(8), 8)
                            Else
                                .OprIdChg = VBStrToHPStr(Space(8), 8)
                            End If
                            ' Arguments 8 and 0 go to the unsigned-number converter, as in the
                            ' COMP call of the other branch.
                            .TimeStamp = VarToHPUnsignedNum(TimeStamp, 8, 0)
                            ' The text returned to the caller is whatever sQDBIInt.AsString
                            ' produces from the members just filled in.
                            sResult = sQDBIInt.AsString

                        End With

                    Catch ex As Exception
                        ' Shows a blocking dialog with the message and stack trace before
                        ' rethrowing, so any interactive caller sees the error even if it then
                        ' catches the exception.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>WHOUSE_SITE.  " &
                               "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The original exception is not set as InnerException. Its message and
                        ' stack trace survive only as text inside the new message.
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' Any other format name, including an unknown one, falls through to the HP layout,
                ' so a misspelt "QDBI" quietly produces the HP record.
                Case Else
                    Try
                        With sHPInt
                            ' In the HP layout DiNo is a plain 2-wide string, with no zero fill
                            ' through InflateString as in the QDBI branch.
                            If DiNo IsNot Nothing Then
                                .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
                            Else
                                .DiNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If WhNo IsNot Nothing Then
                                .WhNo = VBStrToHPStr(WhNo.PadRight(2), 2)
                            Else
                                .WhNo = VBStrToHPStr(Space(2), 2)
                            End If
                            ' The year here is a plain 2-character string and is not passed
                            ' through the QDBI year converter.
                            If YrNo IsNot Nothing Then
                                .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2)
                            Else
                                .YrNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If SiNo IsNot Nothing Then
                                .SiNo = VBStrToHPStr(SiNo.PadRight(4), 4)
                            Else
                                .SiNo = VBStrToHPStr(Space(4), 4)
                            End If
                            ' DistNo, WhouseNo and YearNo are written only in this layout, after
                            ' SiNo, and the QDBI branch ignores them.
                            If DistNo IsNot Nothing Then
                                .DistNo = VBStrToHPStr(DistNo.PadRight(2), 2)
                            Else
                                .DistNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If WhouseNo IsNot Nothing Then
                                .WhouseNo = VBStrToHPStr(WhouseNo.PadRight(2), 2)
                            Else
                                .WhouseNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If YearNo IsNot Nothing Then
                                .YearNo = VBStrToHPStr(YearNo.PadRight(2), 2)
                            Else
                                .YearNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If RoutingCode IsNot Nothing Then
                                .RoutingCode = VBStrToHPStr(RoutingCode.PadRight(4), 4)
                            Else
                                .RoutingCode = VBStrToHPStr(Space(4), 4)
                            End If
                            If StopNumber IsNot Nothing Then
                                .StopNumber = VBStrToHPStr(StopNumber.PadRight(4), 4)
                            Else
                                .StopNumber = VBStrToHPStr(Space(4), 4)
                            End If
                            If Level1Flag IsNot Nothing Then
                                .Level1Flag = VBStrToHPStr(Level1Flag.PadRight(2), 2)
                            Else
                                .Level1Flag = VBStrToHPStr(Space(2), 2)
                            End If
                            If Level2Flag IsNot Nothing Then
                                .Level2Flag = VBStrToHPStr(Level2Flag.PadRight(2), 2)
                            Else
                                .Level2Flag = VBStrToHPStr(Space(2), 2)
                            End If
                            If Level3Flag IsNot Nothing Then
                                .Level3Flag = VBStrToHPStr(Level3Flag.PadRight(2), 2)
                            Else
                                .Level3Flag = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Same four-slot mapping of FrObject and ToObject as in the QDBI
                            ' branch, with the same 8-character width for each slot.
                            If FrObject(0) IsNot Nothing Then
                                .FrObject_1 = VBStrToHPStr(FrObject(0).PadRight(8), 8)
                            Else
                                .FrObject_1 = VBStrToHPStr(Space(8), 8)
                            End If
                            If FrObject(1) IsNot Nothing Then
                                .FrObject_2 = VBStrToHPStr(FrObject(1).PadRight(8), 8)
                            Else
                                .FrObject_2 = VBStrToHPStr(Space(8), 8)
                            End If
                            If FrObject(2) IsNot Nothing Then
                                .FrObject_3 = VBStrToHPStr(FrObject(2).PadRight(8), 8)
                            Else
                                .FrObject_3 = VBStrToHPStr(Space(8), 8)
                            End If
                            If FrObject(3) IsNot Nothing Then
                                .FrObject_4 = VBStrToHPStr(FrObject(3).PadRight(8), 8)
                            Else
                                .FrObject_4 = VBStrToHPStr(Space(8), 8)
                            End If
                            If ToObject(0) IsNot Nothing Then
                                .ToObject_1 = VBStrToHPStr(ToObject(0).PadRight(8), 8)
                            Else
                                .ToObject_1 = VBStrToHPStr(Space(8), 8)
                            End If
                            If ToObject(1) IsNot Nothing Then
                                .ToObject_2 = VBStrToHPStr(ToObject(1).PadRight(8), 8)
                            Else
                                .ToObject_2 = VBStrToHPStr(Space(8), 8)
                            End If
                            If ToObject(2) IsNot Nothing Then
                                .ToObject_3 = VBStrToHPStr(ToObject(2).PadRight(8), 8)
                            Else
                                .ToObject_3 = VBStrToHPStr(Space(8), 8)
                            End If
                            If ToObject(3) IsNot Nothing Then
                                .ToObject_4 = VBStrToHPStr(ToObject(3).PadRight(8), 8)
                            Else
                                .ToObject_4 = VBStrToHPStr(Space(8), 8)
                            End If
                            If GlMode IsNot Nothing Then
                                .GlMode = VBStrToHPStr(GlMode.PadRight(2), 2)
                            Else
                                .GlMode = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Dates use the COMP converter in this layout, so the same date value
                            ' gives different bytes in the two branches.
                            .DateAdded = VBDateToCOMP(DateAdded)
                            .DateChged = VBDateToCOMP(DateChged)
                            If OprIdAdd IsNot Nothing Then
                                ' Operator ids are cut to a 4-character slot in this layout,
                                ' against 8 in the QDBI branch.
                                .OprIdAdd = VBStrToHPStr(OprIdAdd.PadRight(4), 4)
                            Else
                                .OprIdAdd = VBStrToHPStr(Space(4), 4)
                            End If
                            If OprIdChg IsNot Nothing Then
                                .OprIdChg = VBStrToHPStr(OprIdChg.PadRight(4), 4)
                            Else
                                .OprIdChg = VBStrToHPStr(Space(4), 4)
                            End If
                            ' The time stamp is converted with the same arguments, 8 and 0, as the
                            ' QDBI branch, but through the COMP converter.
                            .TimeStamp = VarToCOMP(TimeStamp, 8, 0)
                            ' Rfu exists only in the HP layout and fills 40 characters, written as
                            ' 40 spaces when it is Nothing.
                            If Rfu IsNot Nothing Then
                                .Rfu = VBStrToHPStr(Rfu.PadRight(40), 40)
                            Else
                                .Rfu = VBStrToHPStr(Space(40), 40)
                            End If
                            ' The result is the text of sHPInt after all its members have been set
                            ' above, in the same way as the QDBI branch.
                            sResult = sHPInt.AsString

                        End With

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>WHOUSE_SITE.  " &
                               "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            ' Both branches assign sResult or throw, so the value returned here always comes from
            ' the layout that matched the format name.
            Return sResult
        End Function

    End Structure

End Class
