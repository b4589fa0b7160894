' Turns this structure's fields into one fixed-layout string for the datastore, in one of two
' layouts picked by DataFormatString. The QDBI layout fills the sQDBIInt buffer and every other
' format fills sHPInt. Each field goes through a QSSHPNET converter with a fixed width, and the
' buffer's AsString result is returned. A string field that is Nothing is sent as spaces of its
' width, and any other string is right-padded to that width first. Any failure shows a message box
' and is rethrown as an ApplicationException.
Imports System
Imports System.DateTime
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORTypes
Partial Public Class PERPAY

    Partial Structure D_PC_RANGE_DEF
        Implements IMasterfileRetriever

        'This structure declaration will be used to pull values to and from the datastore 
        '(D_PC_RANGE_DEF)

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format is upper-cased and trimmed before matching, so " qdbi " selects the QDBI
            ' layout, while an empty or unrecognised value falls through to Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' Each string field follows the same pattern: Nothing becomes Space(width),
                    ' otherwise PadRight(width). For example, PraSsNo = "7" reaches the converter
                    ' as "7 ", and Nothing reaches it as two spaces. PadRight only lengthens, so a
                    ' longer value arrives at full length and the converter's width argument
                    ' decides the outcome.
                    Try
                        ' The With block writes each converted value into the sQDBIInt buffer in
                        ' place and returns its AsString after the last assignment.
                        With sQDBIInt
                            If PraDiNo Is Nothing Then
                                ' Unlike the other string fields, PraDiNo in this layout goes
                                ' through InflateString with width 3 and "0" as its third
                                ' argument, not through VbStrToHPStr.
                                .PraDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            Else
                                .PraDiNo = QSSHPNET.InflateString(PraDiNo.PadRight(3), 3, "0", False)
                            End If
                            If PraYrNo Is Nothing Then
                                ' The year field in this layout is padded to 4 and passed to
                                ' VBStrToQDBIYear with the "XXXX" argument. The Case Else layout
                                ' instead treats PraYrNo as a plain 2-wide string.
                                .PraYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            Else
                                .PraYrNo = QSSHPNET.VBStrToQDBIYear(PraYrNo.PadRight(4), "XXXX")
                            End If
                            If PraSsNo Is Nothing Then
                                .PraSsNo = QSSHPNET.VbStrToHPStr(Space(2), 2)
                            Else
                                .PraSsNo = QSSHPNET.VbStrToHPStr(PraSsNo.PadRight(2), 2)
                            End If
                            If PraModelNo Is Nothing Then
                                .PraModelNo = QSSHPNET.VbStrToHPStr(Space(2), 2)
                            Else
                                .PraModelNo = QSSHPNET.VbStrToHPStr(PraModelNo.PadRight(2), 2)
                            End If
                            If PraRange Is Nothing Then
                                .PraRange = QSSHPNET.VbStrToHPStr(Space(4), 4)
                            Else
                                .PraRange = QSSHPNET.VbStrToHPStr(PraRange.PadRight(4), 4)
                            End If
                            ' Audit date and time are passed to their converters directly, with no
                            ' Nothing check, unlike the string fields.
                            .PraAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PraAuditDate)
                            .PraAuditTime = QSSHPNET.VarToHPUnsignedNum(PraAuditTime, 8, 0)
                            If PraAuditId Is Nothing Then
                                .PraAuditId = QSSHPNET.VbStrToHPStr(Space(8), 8)
                            Else
                                .PraAuditId = QSSHPNET.VbStrToHPStr(PraAuditId.PadRight(8), 8)
                            End If
                            ' The four cell audit arrays are read at indexes 0 to 3 and stored in
                            ' the _1 to _4 slots. An array with fewer than four elements raises
                            ' IndexOutOfRangeException, which the Catch below reports and
                            ' rethrows.
                            .PraCellAuditDate_1 = QSSHPNET.VBDateToHPUnsignedNum(PraCellAuditDate(0))
                            .PraCellAuditDate_2 = QSSHPNET.VBDateToHPUnsignedNum(PraCellAuditDate(1))
                            .PraCellAuditDate_3 = QSSHPNET.VBDateToHPUnsignedNum(PraCellAuditDate(2))
                            .PraCellAuditDate_4 = QSSHPNET.VBDateToHPUnsignedNum(PraCellAuditDate(3))
                            .PraCellAuditTime_1 = QSSHPNET.VarToHPUnsignedNum(PraCellAuditTime(0), 8, 0)
                            .PraCellAuditTime_2 = QSSHPNET.VarToHPUnsignedNum(PraCellAuditTime(1), 8, 0)
                            .PraCellAuditTime_3 = QSSHPNET.VarToHPUnsignedNum(PraCellAuditTime(2), 8, 0)
                            .PraCellAuditTime_4 = QSSHPNET.VarToHPUnsignedNum(PraCellAuditTime(3), 8, 0)
                            ' Cell audit IDs are 8 wide in this layout and 4 wide in the Case Else
                            ' layout. PraAuditId follows the same widths.
                            If PraCellAuditId(0) Is Nothing Then
                                .PraCellAuditId_1 = QSSHPNET.VbStrToHPStr(Space(8), 8)
                            Else
                                .PraCellAuditId_1 = QSSHPNET.VbStrToHPStr(PraCellAuditId(0).PadRight(8), 8)
                            End If
                            If PraCellAuditId(1) Is Nothing Then
                                .PraCellAuditId_2 = QSSHPNET.VbStrToHPStr(Space(8), 8)
                            Else
                                .PraCellAuditId_2 = QSSHPNET.VbStrToHPStr(PraCellAuditId(1).PadRight(8), 8)
                            End If
                            If PraCellAuditId(2) Is Nothing Then
                                .PraCellAuditId_3 = QSSHPNET.VbStrToHPStr(Space(8), 8)
                            Else
                                .PraCellAuditId_3 = QSSHPNET.VbStrToHPStr(PraCellAuditId(2).PadRight(8), 8)
                            End If
                            If PraCellAuditId(3) Is Nothing Then
                                .PraCellAuditId_4 = QSSHPNET.VbStrToHPStr(Space(8), 8)
                            Else
                                .PraCellAuditId_4 = QSSHPNET.VbStrToHPStr(PraCellAuditId(3).PadRight(8), 8)
                            End If
                            ' PraName (30) and PraAbbr (8) have the same widths in both layouts.
                            If PraName Is Nothing Then
                                .PraName = QSSHPNET.VbStrToHPStr(Space(30), 30)
                            Else
                                .PraName = QSSHPNET.VbStrToHPStr(PraName.PadRight(30), 30)
                            End If
                            If PraAbbr Is Nothing Then
                                .PraAbbr = QSSHPNET.VbStrToHPStr(Space(8), 8)
                            Else
                                .PraAbbr = QSSHPNET.VbStrToHPStr(PraAbbr.PadRight(8), 8)
                            End If
                            ' Rank order uses the signed QDBI converter here and the unsigned one
                            ' in Case Else, with the same 4 and 2 arguments in both.
                            .PraRankOrder = QSSHPNET.VarToQDBISignedNum(PraRankOrder, 4, 2)
                            ' Increment type and deleted flag are single characters. Nothing
                            ' becomes one space, in both layouts.
                            If PraIncrementType Is Nothing Then
                                .PraIncrementType = QSSHPNET.VbStrToHPStr(Space(1), 1)
                            Else
                                .PraIncrementType = QSSHPNET.VbStrToHPStr(PraIncrementType.PadRight(1), 1)
                            End If
                            If PraDeletedFlag Is Nothing Then
                                .PraDeletedFlag = QSSHPNET.VbStrToHPStr(Space(1), 1)
                            Else
                                .PraDeletedFlag = QSSHPNET.VbStrToHPStr(PraDeletedFlag.PadRight(1), 1)
                            End If
                            ' The increment percent uses the signed QDBI converter with arguments
                            ' 3 and 4. The Case Else layout passes the same arguments to
                            ' VarToCOMP3.
                            .PraIncrementPercent = QSSHPNET.VarToQDBISignedNum(PraIncrementPercent, 3, 4)
                            ' The QDBI layout carries no R-suffixed fields, no PraDist, PraYear or
                            ' PraRfu. Those values are ignored when this format is chosen.
                            Return sQDBIInt.AsString
                        End With
                    Catch myException As Exception
                        ' MsgBox shows a modal dialog, so the caller is held until it is
                        ' dismissed, and only then is the exception raised.
                        MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_PC_RANGE_DEF" & ".  message>" & myException.Message.ToString & "<stacktrace>" & myException.StackTrace.ToString)
                        ' The new ApplicationException carries the original message and stack
                        ' trace as text only. The constructor used takes just a string, so the
                        ' original exception is not attached as InnerException.
                        Throw New System.ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_PC_RANGE_DEF" & ".  message>" & myException.Message.ToString & "<stacktrace>" & myException.StackTrace.ToString)
                    End Try
                ' This branch handles every format other than QDBI, including blank or empty
                ' strings.
                Case Else
                    Try
                        ' The With block fills the sHPInt buffer, whose field set is larger than
                        ' the QDBI one.
                        With sHPInt
                            ' PraDiNo is a plain 2-wide string here, where the QDBI branch used a
                            ' 3-wide InflateString.
                            If PraDiNo Is Nothing Then
                                .PraDiNo = QSSHPNET.VbStrToHPStr(Space(2), 2)
                            Else
                                .PraDiNo = QSSHPNET.VbStrToHPStr(PraDiNo.PadRight(2), 2)
                            End If
                            If PraYrNo Is Nothing Then
                                .PraYrNo = QSSHPNET.VbStrToHPStr(Space(2), 2)
                            Else
                                .PraYrNo = QSSHPNET.VbStrToHPStr(PraYrNo.PadRight(2), 2)
                            End If
                            If PraSsNo Is Nothing Then
                                .PraSsNo = QSSHPNET.VbStrToHPStr(Space(2), 2)
                            Else
                                .PraSsNo = QSSHPNET.VbStrToHPStr(PraSsNo.PadRight(2), 2)
                            End If
                            If PraModelNo Is Nothing Then
                                .PraModelNo = QSSHPNET.VbStrToHPStr(Space(2), 2)
                            Else
                                .PraModelNo = QSSHPNET.VbStrToHPStr(PraModelNo.PadRight(2), 2)
                            End If
                            ' The four R-suffixed fields are written only in this layout, each 2
                            ' wide, in the same order as their unsuffixed counterparts.
                            If PraDiNoR Is Nothing Then
                                .PraDiNoR = QSSHPNET.VbStrToHPStr(Space(2), 2)
                            Else
                                .PraDiNoR = QSSHPNET.VbStrToHPStr(PraDiNoR.PadRight(2), 2)
                            End If
                            If PraYrNoR Is Nothing Then
                                .PraYrNoR = QSSHPNET.VbStrToHPStr(Space(2), 2)
                            Else
                                .PraYrNoR = QSSHPNET.VbStrToHPStr(PraYrNoR.PadRight(2), 2)
                            End If
                            If PraSsNoR Is Nothing Then
                                .PraSsNoR = QSSHPNET.VbStrToHPStr(Space(2), 2)
                            Else
                                .PraSsNoR = QSSHPNET.VbStrToHPStr(PraSsNoR.PadRight(2), 2)
                            End If
                            If PraModelNoR Is Nothing Then
                                .PraModelNoR = QSSHPNET.VbStrToHPStr(Space(2), 2)
                            Else
                                .PraModelNoR = QSSHPNET.VbStrToHPStr(PraModelNoR.PadRight(2), 2)
                            End If
                            ' PraRange is 4 wide in both layouts.
                            If PraRange Is Nothing Then
                                .PraRange = QSSHPNET.VbStrToHPStr(Space(4), 4)
                            Else
                                .PraRange = QSSHPNET.VbStrToHPStr(PraRange.PadRight(4), 4)
                            End If
                            ' PraDist and PraYear appear only in this layout, each 2 wide.
                            If PraDist Is Nothing Then
                                .PraDist = QSSHPNET.VbStrToHPStr(Space(2), 2)
                            Else
                                .PraDist = QSSHPNET.VbStrToHPStr(PraDist.PadRight(2), 2)
                            End If
                            If PraYear Is Nothing Then
                                .PraYear = QSSHPNET.VbStrToHPStr(Space(2), 2)
                            Else
                                .PraYear = QSSHPNET.VbStrToHPStr(PraYear.PadRight(2), 2)
                            End If
                            ' Dates and times here go through the COMP converters rather than the
                            ' unsigned-number ones used in the QDBI branch. The time keeps the 8
                            ' and 0 arguments.
                            .PraAuditDate = QSSHPNET.VBDateToCOMP(PraAuditDate)
                            .PraAuditTime = QSSHPNET.VarToCOMP(PraAuditTime, 8, 0)
                            ' PraAuditId is 4 wide here, half the QDBI width.
                            If PraAuditId Is Nothing Then
                                .PraAuditId = QSSHPNET.VbStrToHPStr(Space(4), 4)
                            Else
                                .PraAuditId = QSSHPNET.VbStrToHPStr(PraAuditId.PadRight(4), 4)
                            End If
                            ' The same index-to-slot mapping as in the QDBI branch applies, so the
                            ' same four-element requirement holds.
                            .PraCellAuditDate_1 = QSSHPNET.VBDateToCOMP(PraCellAuditDate(0))
                            .PraCellAuditDate_2 = QSSHPNET.VBDateToCOMP(PraCellAuditDate(1))
                            .PraCellAuditDate_3 = QSSHPNET.VBDateToCOMP(PraCellAuditDate(2))
                            .PraCellAuditDate_4 = QSSHPNET.VBDateToCOMP(PraCellAuditDate(3))
                            .PraCellAuditTime_1 = QSSHPNET.VarToCOMP(PraCellAuditTime(0), 8, 0)
                            .PraCellAuditTime_2 = QSSHPNET.VarToCOMP(PraCellAuditTime(1), 8, 0)
                            .PraCellAuditTime_3 = QSSHPNET.VarToCOMP(PraCellAuditTime(2), 8, 0)
                            .PraCellAuditTime_4 = QSSHPNET.VarToCOMP(PraCellAuditTime(3), 8, 0)
                            ' Each cell audit ID is cut to a 4-wide slot in this layout.
                            If PraCellAuditId(0) Is Nothing Then
                                .PraCellAuditId_1 = QSSHPNET.VbStrToHPStr(Space(4), 4)
                            Else
                                .PraCellAuditId_1 = QSSHPNET.VbStrToHPStr(PraCellAuditId(0).PadRight(4), 4)
                            End If
                            If PraCellAuditId(1) Is Nothing Then
                                .PraCellAuditId_2 = QSSHPNET.VbStrToHPStr(Space(4), 4)
                            Else
                                .PraCellAuditId_2 = QSSHPNET.VbStrToHPStr(PraCellAuditId(1).PadRight(4), 4)
                            End If
                            If PraCellAuditId(2) Is Nothing Then
                                .PraCellAuditId_3 = QSSHPNET.VbStrToHPStr(Space(4), 4)
                            Else
                                .PraCellAuditId_3 = QSSHPNET.VbStrToHPStr(PraCellAuditId(2).PadRight(4), 4)
                            End If
                            If PraCellAuditId(3) Is Nothing Then
                                .PraCellAuditId_4 = QSSHPNET.VbStrToHPStr(Space(4), 4)
                            Else
                                .PraCellAuditId_4 = QSSHPNET.VbStrToHPStr(PraCellAuditId(3).PadRight(4), 4)
                            End If
                            ' Name and abbreviation keep the 30 and 8 widths used in the QDBI
                            ' layout.
                            If PraName Is Nothing Then
                                .PraName = QSSHPNET.VbStrToHPStr(Space(30), 30)
                            Else
                                .PraName = QSSHPNET.VbStrToHPStr(PraName.PadRight(30), 30)
                            End If
                            If PraAbbr Is Nothing Then
                                .PraAbbr = QSSHPNET.VbStrToHPStr(Space(8), 8)
                            Else
                                .PraAbbr = QSSHPNET.VbStrToHPStr(PraAbbr.PadRight(8), 8)
                            End If
                            ' Rank order uses the unsigned converter here, with the same 4 and 2
                            ' arguments as the signed QDBI call.
                            .PraRankOrder = QSSHPNET.VarToHPUnsignedNum(PraRankOrder, 4, 2)
                            ' The single-character flags are handled exactly as in the QDBI
                            ' branch.
                            If PraIncrementType Is Nothing Then
                                .PraIncrementType = QSSHPNET.VbStrToHPStr(Space(1), 1)
                            Else
                                .PraIncrementType = QSSHPNET.VbStrToHPStr(PraIncrementType.PadRight(1), 1)
                            End If
                            If PraDeletedFlag Is Nothing Then
                                .PraDeletedFlag = QSSHPNET.VbStrToHPStr(Space(1), 1)
                            Else
                                .PraDeletedFlag = QSSHPNET.VbStrToHPStr(PraDeletedFlag.PadRight(1), 1)
                            End If
                            ' VarToCOMP3 takes the same 3 and 4 arguments that VarToQDBISignedNum
                            ' takes in the QDBI branch.
                            .PraIncrementPercent = QSSHPNET.VarToCOMP3(PraIncrementPercent, 3, 4)
                            ' PraRfu exists only in this layout and is padded to 50, or sent as 50
                            ' spaces when Nothing.
                            If PraRfu Is Nothing Then
                                .PraRfu = QSSHPNET.VbStrToHPStr(Space(50), 50)
                            Else
                                .PraRfu = QSSHPNET.VbStrToHPStr(PraRfu.PadRight(50), 50)
                            End If
                            ' Every field written above feeds sHPInt.AsString, so the returned
                            ' string reflects this call's values for all assigned slots.
                            Return sHPInt.AsString
                        End With
                    Catch myException As Exception
                        ' This handler matches the QDBI one, so a caller cannot tell from the
                        ' message which layout failed.
                        MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_PC_RANGE_DEF" & ".  message>" & myException.Message.ToString & "<stacktrace>" & myException.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_PC_RANGE_DEF" & ".  message>" & myException.Message.ToString & "<stacktrace>" & myException.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure

End Class
