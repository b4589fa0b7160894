' Converts a retirement pay record between its typed fields and the fixed-width text record held
' in sQDBIInt, in both directions, and exposes both directions through IMasterfileRetriever.
' AsString copies every public field into sQDBIInt and then returns that record's text. It turns
' null strings into blanks and gives each numeric field a digit count and a decimal count.
' FromString reverses this: it parses the text into sQDBIInt and builds a new structure from its
' character arrays. sQDBIInt is the state both directions share, so each call overwrites whatever
' the previous call left there, and any conversion error is shown in a message box and then
' rethrown as ApplicationException.
Imports System.Math
Imports LorroZo.TELTANORNetBase
Imports System.Convert
Partial Public Class PERPAY

    Partial Public Structure D_PAY_RETIREMENT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds the record text from the current field values, and DataFormatString is not read.
        ''' Each field is written into sQDBIInt before the record's own AsString produces the
        ''' result, so the returned text reflects this call's values, and sQDBIInt keeps them
        ''' afterwards.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Try
                With sQDBIInt
                    ' Each string field follows the same rule. Nothing becomes Space(width), and
                    ' any other value is lengthened by PadRight to the field width, so "7" becomes
                    ' "7" plus two spaces for the 3-wide PptDiNo. PadRight never shortens, so a
                    ' longer value reaches the helper at full length.
                    If PptDiNo Is Nothing Then
                        ' Passes width 3 with "0" as the fill character, unlike the later text
                        ' fields, which go through VBStrToHPStr with only a width.
                        .PptDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                    Else
                        .PptDiNo = QSSHPNET.InflateString(PptDiNo.PadRight(3), 3, "0", False)
                    End If
                    ' Nine digits with no decimals. On read, the value comes back through CInt,
                    ' which holds any nine-digit number because 999,999,999 is below Int32's
                    ' maximum of 2,147,483,647.
                    .PptSsn = QSSHPNET.VarToHPUnsignedNum(PptSsn, 9, 0)
                    If PptYrNo Is Nothing Then
                        ' The year is padded to four characters and converted with the pattern
                        ' "XXXX".
                        .PptYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                    Else
                        .PptYrNo = QSSHPNET.VBStrToQDBIYear(PptYrNo.PadRight(4), "XXXX")
                    End If
                    ' Both sequence numbers are two digits with no decimals, and FromString reads
                    ' them back with CInt.
                    .PptSeqNo = QSSHPNET.VarToHPUnsignedNum(PptSeqNo, 2, 0)
                    .PptRetSeqNo = QSSHPNET.VarToHPUnsignedNum(PptRetSeqNo, 2, 0)
                    ' Dates go through a dedicated helper rather than a width and scale, and
                    ' FromString uses the matching HPUnsignedNumToVBDate.
                    .PptDateStart = QSSHPNET.VBDateToHPUnsignedNum(PptDateStart)
                    .PptDateEnd = QSSHPNET.VBDateToHPUnsignedNum(PptDateEnd)
                    ' Signed numbers take a digit count and a decimal count: 5 and 2 here, 2 and 2
                    ' for hours per day, and 7 and 2 for earnings and the retirement base.
                    ' FromString passes the same 2 decimals back, so any change of scale has to be
                    ' made on both sides together.
                    .PptBaseHours = QSSHPNET.VarToQDBISignedNum(PptBaseHours, 5, 2)
                    .PptHoursDay = QSSHPNET.VarToQDBISignedNum(PptHoursDay, 2, 2)
                    .PptEarnings = QSSHPNET.VarToQDBISignedNum(PptEarnings, 7, 2)
                    .PptAnnualRetBase = QSSHPNET.VarToQDBISignedNum(PptAnnualRetBase, 7, 2)
                    If PptApptId Is Nothing Then
                        ' The appointment id is 10 wide, and the code fields that follow are each
                        ' 4 wide.
                        .PptApptId = QSSHPNET.VBStrToHPStr(Space(10), 10)
                    Else
                        .PptApptId = QSSHPNET.VBStrToHPStr(PptApptId.PadRight(10), 10)
                    End If
                    If PptExpectedPayPeriod Is Nothing Then
                        .PptExpectedPayPeriod = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    Else
                        .PptExpectedPayPeriod = QSSHPNET.VBStrToHPStr(PptExpectedPayPeriod.PadRight(4), 4)
                    End If
                    If PptServiceType Is Nothing Then
                        .PptServiceType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    Else
                        .PptServiceType = QSSHPNET.VBStrToHPStr(PptServiceType.PadRight(4), 4)
                    End If
                    If PptEarningsType Is Nothing Then
                        .PptEarningsType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    Else
                        .PptEarningsType = QSSHPNET.VBStrToHPStr(PptEarningsType.PadRight(4), 4)
                    End If
                    If PptTimeBase Is Nothing Then
                        .PptTimeBase = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    Else
                        .PptTimeBase = QSSHPNET.VBStrToHPStr(PptTimeBase.PadRight(4), 4)
                    End If
                    If PptTypeRfu01 Is Nothing Then
                        ' The reserved type fields are PptTypeRfu01 to 05 here but PptTypeRfu_1 to
                        ' _5 on sQDBIInt, so they are paired by their number.
                        .PptTypeRfu_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    Else
                        .PptTypeRfu_1 = QSSHPNET.VBStrToHPStr(PptTypeRfu01.PadRight(4), 4)
                    End If
                    If PptTypeRfu02 Is Nothing Then
                        .PptTypeRfu_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    Else
                        .PptTypeRfu_2 = QSSHPNET.VBStrToHPStr(PptTypeRfu02.PadRight(4), 4)
                    End If
                    If PptTypeRfu03 Is Nothing Then
                        .PptTypeRfu_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    Else
                        .PptTypeRfu_3 = QSSHPNET.VBStrToHPStr(PptTypeRfu03.PadRight(4), 4)
                    End If
                    If PptTypeRfu04 Is Nothing Then
                        .PptTypeRfu_4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    Else
                        .PptTypeRfu_4 = QSSHPNET.VBStrToHPStr(PptTypeRfu04.PadRight(4), 4)
                    End If
                    If PptTypeRfu05 Is Nothing Then
                        .PptTypeRfu_5 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    Else
                        .PptTypeRfu_5 = QSSHPNET.VBStrToHPStr(PptTypeRfu05.PadRight(4), 4)
                    End If
                    ' The five reserved amounts use the same 7-digit, 2-decimal layout as
                    ' PptEarnings.
                    .PptAmountRfu_1 = QSSHPNET.VarToQDBISignedNum(PptAmountRfu01, 7, 2)
                    .PptAmountRfu_2 = QSSHPNET.VarToQDBISignedNum(PptAmountRfu02, 7, 2)
                    .PptAmountRfu_3 = QSSHPNET.VarToQDBISignedNum(PptAmountRfu03, 7, 2)
                    .PptAmountRfu_4 = QSSHPNET.VarToQDBISignedNum(PptAmountRfu04, 7, 2)
                    .PptAmountRfu_5 = QSSHPNET.VarToQDBISignedNum(PptAmountRfu05, 7, 2)
                    If PptFlag01 Is Nothing Then
                        ' The ten flags are single characters, and Nothing becomes one space.
                        .PptFlag01 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    Else
                        .PptFlag01 = QSSHPNET.VBStrToHPStr(PptFlag01.PadRight(1), 1)
                    End If
                    If PptFlag02 Is Nothing Then
                        .PptFlag02 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    Else
                        .PptFlag02 = QSSHPNET.VBStrToHPStr(PptFlag02.PadRight(1), 1)
                    End If
                    If PptFlag03 Is Nothing Then
                        .PptFlag03 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    Else
                        .PptFlag03 = QSSHPNET.VBStrToHPStr(PptFlag03.PadRight(1), 1)
                    End If
                    If PptFlag04 Is Nothing Then
                        .PptFlag04 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    Else
                        .PptFlag04 = QSSHPNET.VBStrToHPStr(PptFlag04.PadRight(1), 1)
                    End If
                    If PptFlag05 Is Nothing Then
                        .PptFlag05 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    Else
                        .PptFlag05 = QSSHPNET.VBStrToHPStr(PptFlag05.PadRight(1), 1)
                    End If
                    If PptFlag06 Is Nothing Then
                        .PptFlag06 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    Else
                        .PptFlag06 = QSSHPNET.VBStrToHPStr(PptFlag06.PadRight(1), 1)
                    End If
                    If PptFlag07 Is Nothing Then
                        .PptFlag07 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    Else
                        .PptFlag07 = QSSHPNET.VBStrToHPStr(PptFlag07.PadRight(1), 1)
                    End If
                    If PptFlag08 Is Nothing Then
                        .PptFlag08 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    Else
                        .PptFlag08 = QSSHPNET.VBStrToHPStr(PptFlag08.PadRight(1), 1)
                    End If
                    If PptFlag09 Is Nothing Then
                        .PptFlag09 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    Else
                        .PptFlag09 = QSSHPNET.VBStrToHPStr(PptFlag09.PadRight(1), 1)
                    End If
                    If PptFlag10 Is Nothing Then
                        .PptFlag10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    Else
                        .PptFlag10 = QSSHPNET.VBStrToHPStr(PptFlag10.PadRight(1), 1)
                    End If
                    If PptAuditId Is Nothing Then
                        ' The audit id is 8 wide.
                        .PptAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                    Else
                        .PptAuditId = QSSHPNET.VBStrToHPStr(PptAuditId.PadRight(8), 8)
                    End If
                    .PptAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PptAuditDate)
                    ' The audit time is eight digits with no decimals, so it is held as an integer
                    ' rather than a date, and 99,999,999 fits in an Int32.
                    .PptAuditTime = QSSHPNET.VarToHPUnsignedNum(PptAuditTime, 8, 0)
                End With
                ' Reached only after every field has converted, and the text comes from the record
                ' now held in sQDBIInt.
                Return sQDBIInt.AsString
            Catch ex As Exception
                ' The message box blocks until it is dismissed. The error is then raised again as
                ' ApplicationException, with the original message and stack trace carried only as
                ' text, so callers must catch ApplicationException rather than the original
                ' exception type.
                MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_RETIREMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_RETIREMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Parses str into a new structure, and DataFormatString is not read. The current
        ''' instance's public fields are left as they were, but its sQDBIInt is replaced by the
        ''' parsed record.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PAY_RETIREMENT
            Try
                ' Fields are set on a separate instance, made with the one-argument constructor,
                ' which is returned instead of this one.
                Dim TmpRetVal As New D_PAY_RETIREMENT(Nothing)
                ' Must run first, because every line below reads the parsed character arrays of
                ' sQDBIInt through New String.
                sQDBIInt = sQDBIInt.FromString(str)
                With TmpRetVal
                    ' DeflateString gets the same width 3 and "0" that InflateString got on write,
                    ' with True as the last argument where the write side passed False.
                    .PptDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.PptDiNo), 3, "0", True)
                    ' CInt turns the helper's result into an Integer, and a result it cannot
                    ' convert throws into the Catch below.
                    .PptSsn = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PptSsn), 0))
                    ' The year is read back with the pattern "XX".
                    .PptYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.PptYrNo), "XX")
                    .PptSeqNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PptSeqNo), 0))
                    .PptRetSeqNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PptRetSeqNo), 0))
                    .PptDateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PptDateStart))
                    .PptDateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PptDateEnd))
                    .PptBaseHours = ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PptBaseHours), 2))
                    .PptHoursDay = ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PptHoursDay), 2))
                    .PptEarnings = ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PptEarnings), 2))
                    .PptAnnualRetBase = ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PptAnnualRetBase), 2))
                    ' Text fields pass no width on read, while each one carried its own width on
                    ' write.
                    .PptApptId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptApptId))
                    .PptExpectedPayPeriod = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptExpectedPayPeriod))
                    .PptServiceType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptServiceType))
                    .PptEarningsType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptEarningsType))
                    .PptTimeBase = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptTimeBase))
                    .PptTypeRfu01 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptTypeRfu_1))
                    .PptTypeRfu02 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptTypeRfu_2))
                    .PptTypeRfu03 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptTypeRfu_3))
                    .PptTypeRfu04 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptTypeRfu_4))
                    .PptTypeRfu05 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptTypeRfu_5))
                    .PptAmountRfu01 = ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PptAmountRfu_1), 2))
                    .PptAmountRfu02 = ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PptAmountRfu_2), 2))
                    .PptAmountRfu03 = ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PptAmountRfu_3), 2))
                    .PptAmountRfu04 = ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PptAmountRfu_4), 2))
                    .PptAmountRfu05 = ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PptAmountRfu_5), 2))
                    ' The ten one-character flags come back through the same text helper as the
                    ' wider codes.
                    .PptFlag01 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptFlag01))
                    .PptFlag02 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptFlag02))
                    .PptFlag03 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptFlag03))
                    .PptFlag04 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptFlag04))
                    .PptFlag05 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptFlag05))
                    .PptFlag06 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptFlag06))
                    .PptFlag07 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptFlag07))
                    .PptFlag08 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptFlag08))
                    .PptFlag09 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptFlag09))
                    .PptFlag10 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptFlag10))
                    .PptAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PptAuditId))
                    .PptAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PptAuditDate))
                    ' The eight-digit audit time is read back with CInt, the same way as the
                    ' sequence numbers.
                    .PptAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PptAuditTime), 0))
                End With
                ' The caller receives the new instance, because a structure is returned by value.
                Return TmpRetVal
            Catch ex As Exception
                ' Same reporting as in AsString, with the text naming FromString.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PAY_RETIREMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PAY_RETIREMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function


        ''' <summary>
        ''' The obj argument is not read, and the text always comes from this instance, so this must
        ''' be called on the record that is to be written.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returning the structure as IMasterfileRetriever boxes a copy of it. As a side effect,
        ''' sQDBIInt on this instance is updated through FromString.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
