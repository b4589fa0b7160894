' Builds a fixed-width text form of an M_BOARD_DATES record, in one of two layouts chosen by the
' format argument. AsString reads the structure's own values (the MbdDiNo and MbdYrNo strings, the
' fifty dates in MbdBoardDate, and the audit id, date and time) and converts each through QSSHPNET
' helpers. It writes them into sQDBIInt for the QDBI format, or into sHPInt for every other
' format, and returns whatever that target's AsString yields. The two layouts differ in field
' widths and in the date and number encodings they use. Any failure is shown in a message box and
' then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region "M_BOARD_DATES"

    Partial Public Structure M_BOARD_DATES
        Implements IMasterfileRetriever

#Region " FILE STRUCTURE "

#Region " STRUCTURES "

#End Region

#End Region

#Region " METHODS "

        '-------------------------------------------------
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Purpose: Returns structure as string using the proper data type

            Dim sOut As String
            ' The format name is trimmed and uppercased before matching, so " qdbi " becomes
            ' "QDBI" and takes the first branch. After that the comparison is exact, so any other
            ' text, including an empty string, falls to Case Else.
            Dim sFormat As String = Trim(UCase(DataFormatString))

            Select Case sFormat
                ' In the QDBI layout MbdDiNo is 3 wide, MbdYrNo is 4 wide and MbdAuditId is 8
                ' wide, and the dates and the time go through the HPUnsignedNum converters.
                Case "QDBI"
                    Try
                        ' Each converted value is assigned into sQDBIInt, and its AsString is
                        ' called only after every field is set, so the returned text reflects the
                        ' values of this call.
                        With sQDBIInt
                            ' Calling PadRight on Nothing would throw, so each string field is
                            ' checked first and replaced by spaces of the field's width. PadRight
                            ' only widens, so a value longer than the width reaches the converter
                            ' unchanged, together with the width argument.
                            If Not MbdDiNo Is Nothing Then
                                ' For example, MbdDiNo "7" is padded to "7  " before InflateString
                                ' receives it with width 3, fill "0" and False.
                                .MbdDiNo = QSSHPNET.InflateString(MbdDiNo.PadRight(3), 3, "0", False)
                            Else
                                .MbdDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If Not MbdYrNo Is Nothing Then
                                ' MbdYrNo is padded to 4 characters and handed to VBStrToQDBIYear
                                ' together with the "XXXX" argument.
                                .MbdYrNo = QSSHPNET.VBStrToQDBIYear(MbdYrNo.PadRight(4), "XXXX")
                            Else
                                .MbdYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            ' Array slots are shifted by one: MbdBoardDate(0) fills MbdBoardDate_1
                            ' and MbdBoardDate(49) fills MbdBoardDate_50, so the array must hold
                            ' at least 50 entries. A shorter array or a Nothing array raises an
                            ' exception, which the Catch below turns into an ApplicationException.
                            .MbdBoardDate_1 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(0))
                            .MbdBoardDate_2 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(1))
                            .MbdBoardDate_3 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(2))
                            .MbdBoardDate_4 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(3))
                            .MbdBoardDate_5 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(4))
                            .MbdBoardDate_6 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(5))
                            .MbdBoardDate_7 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(6))
                            .MbdBoardDate_8 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(7))
                            .MbdBoardDate_9 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(8))
                            .MbdBoardDate_10 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(9))
                            .MbdBoardDate_11 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(10))
                            .MbdBoardDate_12 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(11))
                            .MbdBoardDate_13 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(12))
                            .MbdBoardDate_14 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(13))
                            .MbdBoardDate_15 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(14))
                            .MbdBoardDate_16 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(15))
                            .MbdBoardDate_17 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(16))
                            .MbdBoardDate_18 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(17))
                            .MbdBoardDate_19 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(18))
                            .MbdBoardDate_20 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(19))
                            .MbdBoardDate_21 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(20))
                            .MbdBoardDate_22 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(21))
                            .MbdBoardDate_23 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(22))
                            .MbdBoardDate_24 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(23))
                            .MbdBoardDate_25 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(24))
                            .MbdBoardDate_26 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(25))
                            .MbdBoardDate_27 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(26))
                            .MbdBoardDate_28 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(27))
                            .MbdBoardDate_29 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(28))
                            .MbdBoardDate_30 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(29))
                            .MbdBoardDate_31 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(30))
                            .MbdBoardDate_32 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(31))
                            .MbdBoardDate_33 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(32))
                            .MbdBoardDate_34 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(33))
                            .MbdBoardDate_35 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(34))
                            .MbdBoardDate_36 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(35))
                            .MbdBoardDate_37 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(36))
                            .MbdBoardDate_38 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(37))
                            .MbdBoardDate_39 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(38))
                            .MbdBoardDate_40 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(39))
                            .MbdBoardDate_41 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(40))
                            .MbdBoardDate_42 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(41))
                            .MbdBoardDate_43 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(42))
                            .MbdBoardDate_44 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(43))
                            .MbdBoardDate_45 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(44))
                            .MbdBoardDate_46 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(45))
                            .MbdBoardDate_47 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(46))
                            .MbdBoardDate_48 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(47))
                            .MbdBoardDate_49 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(48))
                            .MbdBoardDate_50 = QSSHPNET.VBDateToHPUnsignedNum(MbdBoardDate(49))
                            If Not MbdAuditId Is Nothing Then
                                ' MbdAuditId is padded to 8 and converted with VBStrToHPStr, the
                                ' same helper the other branch uses with width 4.
                                .MbdAuditId = QSSHPNET.VBStrToHPStr(MbdAuditId.PadRight(8), 8)
                            Else
                                .MbdAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' MbdAuditDate is converted on its own with VBDateToHPUnsignedNum,
                            ' separately from the fifty board dates.
                            .MbdAuditDate = QSSHPNET.VBDateToHPUnsignedNum(MbdAuditDate)
                            ' MbdAuditTime is passed to VarToHPUnsignedNum with the arguments 8
                            ' and 0, the same pair the other branch gives to VarToCOMP.
                            .MbdAuditTime = QSSHPNET.VarToHPUnsignedNum(MbdAuditTime, 8, 0)
                            ' sOut is set only here and in the matching line of Case Else. If
                            ' either branch throws, the function never reaches the final
                            ' assignment of its result.
                            sOut = sQDBIInt.AsString()
                        End With
                    Catch ex As Exception
                        ' The message box appears before the exception leaves the method, so an
                        ' interactive user sees the error text even if a caller later handles the
                        ' thrown exception.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_BOARD_DATES.  " & _
                                            "message>" & ex.Message.ToString & "<" & _
                                            "stacktrace>" & ex.StackTrace.ToString)
                        ' The new exception carries the original message and stack trace as text
                        ' inside its own message, framed by the message> and stacktrace> markers.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_BOARD_DATES.  " & _
                                            "message>" & ex.Message.ToString & "<" & _
                                            "stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every format other than QDBI uses this narrower layout: MbdDiNo and MbdYrNo are
                ' 2 wide, MbdAuditId is 4 wide, and the dates and the time go through COMP
                ' converters.
                Case Else
                    Try
                        With sHPInt
                            If Not MbdDiNo Is Nothing Then
                                ' Both short string fields use VBStrToHPStr with width 2, so "7"
                                ' becomes "7 " before conversion, instead of going through the
                                ' InflateString step used in the QDBI branch.
                                .MbdDiNo = QSSHPNET.VBStrToHPStr(MbdDiNo.PadRight(2), 2)
                            Else
                                .MbdDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not MbdYrNo Is Nothing Then
                                .MbdYrNo = QSSHPNET.VBStrToHPStr(MbdYrNo.PadRight(2), 2)
                            Else
                                .MbdYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' The index offset is the same as in the QDBI branch, with fifty dates
                            ' from MbdBoardDate(0) through MbdBoardDate(49), but each date goes
                            ' through VBDateToCOMP.
                            .MbdBoardDate_1 = QSSHPNET.VBDateToCOMP(MbdBoardDate(0))
                            .MbdBoardDate_2 = QSSHPNET.VBDateToCOMP(MbdBoardDate(1))
                            .MbdBoardDate_3 = QSSHPNET.VBDateToCOMP(MbdBoardDate(2))
                            .MbdBoardDate_4 = QSSHPNET.VBDateToCOMP(MbdBoardDate(3))
                            .MbdBoardDate_5 = QSSHPNET.VBDateToCOMP(MbdBoardDate(4))
                            .MbdBoardDate_6 = QSSHPNET.VBDateToCOMP(MbdBoardDate(5))
                            .MbdBoardDate_7 = QSSHPNET.VBDateToCOMP(MbdBoardDate(6))
                            .MbdBoardDate_8 = QSSHPNET.VBDateToCOMP(MbdBoardDate(7))
                            .MbdBoardDate_9 = QSSHPNET.VBDateToCOMP(MbdBoardDate(8))
                            .MbdBoardDate_10 = QSSHPNET.VBDateToCOMP(MbdBoardDate(9))
                            .MbdBoardDate_11 = QSSHPNET.VBDateToCOMP(MbdBoardDate(10))
                            .MbdBoardDate_12 = QSSHPNET.VBDateToCOMP(MbdBoardDate(11))
                            .MbdBoardDate_13 = QSSHPNET.VBDateToCOMP(MbdBoardDate(12))
                            .MbdBoardDate_14 = QSSHPNET.VBDateToCOMP(MbdBoardDate(13))
                            .MbdBoardDate_15 = QSSHPNET.VBDateToCOMP(MbdBoardDate(14))
                            .MbdBoardDate_16 = QSSHPNET.VBDateToCOMP(MbdBoardDate(15))
                            .MbdBoardDate_17 = QSSHPNET.VBDateToCOMP(MbdBoardDate(16))
                            .MbdBoardDate_18 = QSSHPNET.VBDateToCOMP(MbdBoardDate(17))
                            .MbdBoardDate_19 = QSSHPNET.VBDateToCOMP(MbdBoardDate(18))
                            .MbdBoardDate_20 = QSSHPNET.VBDateToCOMP(MbdBoardDate(19))
                            .MbdBoardDate_21 = QSSHPNET.VBDateToCOMP(MbdBoardDate(20))
                            .MbdBoardDate_22 = QSSHPNET.VBDateToCOMP(MbdBoardDate(21))
                            .MbdBoardDate_23 = QSSHPNET.VBDateToCOMP(MbdBoardDate(22))
                            .MbdBoardDate_24 = QSSHPNET.VBDateToCOMP(MbdBoardDate(23))
                            .MbdBoardDate_25 = QSSHPNET.VBDateToCOMP(MbdBoardDate(24))
                            .MbdBoardDate_26 = QSSHPNET.VBDateToCOMP(MbdBoardDate(25))
                            .MbdBoardDate_27 = QSSHPNET.VBDateToCOMP(MbdBoardDate(26))
                            .MbdBoardDate_28 = QSSHPNET.VBDateToCOMP(MbdBoardDate(27))
                            .MbdBoardDate_29 = QSSHPNET.VBDateToCOMP(MbdBoardDate(28))
                            .MbdBoardDate_30 = QSSHPNET.VBDateToCOMP(MbdBoardDate(29))
                            .MbdBoardDate_31 = QSSHPNET.VBDateToCOMP(MbdBoardDate(30))
                            .MbdBoardDate_32 = QSSHPNET.VBDateToCOMP(MbdBoardDate(31))
                            .MbdBoardDate_33 = QSSHPNET.VBDateToCOMP(MbdBoardDate(32))
                            .MbdBoardDate_34 = QSSHPNET.VBDateToCOMP(MbdBoardDate(33))
                            .MbdBoardDate_35 = QSSHPNET.VBDateToCOMP(MbdBoardDate(34))
                            .MbdBoardDate_36 = QSSHPNET.VBDateToCOMP(MbdBoardDate(35))
                            .MbdBoardDate_37 = QSSHPNET.VBDateToCOMP(MbdBoardDate(36))
                            .MbdBoardDate_38 = QSSHPNET.VBDateToCOMP(MbdBoardDate(37))
                            .MbdBoardDate_39 = QSSHPNET.VBDateToCOMP(MbdBoardDate(38))
                            .MbdBoardDate_40 = QSSHPNET.VBDateToCOMP(MbdBoardDate(39))
                            .MbdBoardDate_41 = QSSHPNET.VBDateToCOMP(MbdBoardDate(40))
                            .MbdBoardDate_42 = QSSHPNET.VBDateToCOMP(MbdBoardDate(41))
                            .MbdBoardDate_43 = QSSHPNET.VBDateToCOMP(MbdBoardDate(42))
                            .MbdBoardDate_44 = QSSHPNET.VBDateToCOMP(MbdBoardDate(43))
                            .MbdBoardDate_45 = QSSHPNET.VBDateToCOMP(MbdBoardDate(44))
                            .MbdBoardDate_46 = QSSHPNET.VBDateToCOMP(MbdBoardDate(45))
                            .MbdBoardDate_47 = QSSHPNET.VBDateToCOMP(MbdBoardDate(46))
                            .MbdBoardDate_48 = QSSHPNET.VBDateToCOMP(MbdBoardDate(47))
                            .MbdBoardDate_49 = QSSHPNET.VBDateToCOMP(MbdBoardDate(48))
                            .MbdBoardDate_50 = QSSHPNET.VBDateToCOMP(MbdBoardDate(49))
                            If Not MbdAuditId Is Nothing Then
                                ' The audit id is padded to 4 here, half the width used by the
                                ' QDBI branch, and a Nothing value becomes four spaces.
                                .MbdAuditId = QSSHPNET.VBStrToHPStr(MbdAuditId.PadRight(4), 4)
                            Else
                                .MbdAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' The audit date and time use the COMP converters, and the time keeps
                            ' the same 8 and 0 arguments as in the QDBI branch.
                            .MbdAuditDate = QSSHPNET.VBDateToCOMP(MbdAuditDate)
                            .MbdAuditTime = QSSHPNET.VarToCOMP(MbdAuditTime, 8, 0)
                            ' The result comes from sHPInt rather than sQDBIInt, so the output's
                            ' length and encoding depend on which branch ran.
                            sOut = sHPInt.AsString()
                        End With
                    Catch ex As Exception
                        ' The error handling repeats the QDBI branch word for word, so the message
                        ' does not say which layout was being built when the failure happened.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_BOARD_DATES.  " & _
                                            "message>" & ex.Message.ToString & "<" & _
                                            "stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_BOARD_DATES.  " & _
                                            "message>" & ex.Message.ToString & "<" & _
                                            "stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            ' The function result is assigned through the function name, returning the text built
            ' by whichever branch completed.
            AsString = sOut
        End Function
        '-------------------------------------------------

#End Region

    End Structure
#End Region

End Class
