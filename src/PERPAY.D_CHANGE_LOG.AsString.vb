' Turns one D_CHANGE_LOG record into a fixed-width string in one of two record layouts, chosen by
' the format argument. "QDBI" fills the sQDBIInt buffer, and any other value fills sHPInt. Every
' text field is right-padded to its slot width, with Nothing replaced by spaces, then passed
' through a converter into the matching buffer field. Dates and the audit time go through numeric
' converters that differ between the two layouts. The buffer's own AsString gives the result, so
' all fields must be assigned before it is read.
Option Strict Off
Option Explicit On

Imports System
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY


    Partial Public Structure D_CHANGE_LOG
        Implements TELTANORNetBase.IMasterfileRetriever
       


        '-- Create an object of this datatype with this function.
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' RetVar is assigned only at the end of each Try block, and every Catch rethrows, so
            ' the final Return is reached only after a successful assignment.
            Dim RetVar As String
            ' Upper-casing and trimming make " qdbi " select the same layout as "QDBI". A null or
            ' empty format never equals "QDBI", so it falls through to the second layout.
            Dim UPD As String = Trim(UCase(DataFormatString))

            ' Only an exact "QDBI" after normalisation takes this branch. Every other string,
            ' including unrecognised ones, produces the other layout rather than an error.
            If UPD = "QDBI" Then
                Try

                    With sQDBIInt
                        If Not PpchDiNo Is Nothing Then
                            ' In this layout the DiNo slot is 3 wide and goes through
                            ' InflateString with "0" and False, unlike the 2-wide plain string
                            ' slot in the other layout. PadRight only lengthens, so "7" becomes "7
                            ' ", but a value longer than 3 reaches InflateString unchanged.
                            .PpchDiNo = InflateString(PpchDiNo.PadRight(3), 3, "0", False)
                        Else
                            ' Nothing becomes three spaces, the same width a padded value would
                            ' have, so a null field and a blank field reach the converter
                            ' identically.
                            .PpchDiNo = InflateString(Space(3), 3, "0", False)
                        End If
                        If Not PpchLogType Is Nothing Then
                            ' The remaining text fields follow the same pattern: pad to the slot
                            ' width, or use that many spaces when Nothing, then convert with the
                            ' same width. For example, LogType "AB" is sent as "AB  " with width
                            ' 4.
                            .PpchLogType = VBStrToHPStr(PpchLogType.PadRight(4), 4)
                        Else
                            .PpchLogType = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not PpchLogValue Is Nothing Then
                            .PpchLogValue = VBStrToHPStr(PpchLogValue.PadRight(20), 20)
                        Else
                            .PpchLogValue = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not PpchSource Is Nothing Then
                            .PpchSource = VBStrToHPStr(PpchSource.PadRight(8), 8)
                        Else
                            .PpchSource = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not PpchEvent Is Nothing Then
                            .PpchEvent = VBStrToHPStr(PpchEvent.PadRight(10), 10)
                        Else
                            .PpchEvent = VBStrToHPStr(Space(10), 10)
                        End If
                        ' PpchChgSeq is read by index 0 to 3 and lands in the one-based fields _1
                        ' to _4. A failure while reading any element is caught by the handler
                        ' below and rethrown.
                        If Not PpchChgSeq(0) Is Nothing Then
                            .PpchChgSeq_1 = VBStrToHPStr(PpchChgSeq(0).PadRight(2), 2)
                        Else
                            .PpchChgSeq_1 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PpchChgSeq(1) Is Nothing Then
                            .PpchChgSeq_2 = VBStrToHPStr(PpchChgSeq(1).PadRight(2), 2)
                        Else
                            .PpchChgSeq_2 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PpchChgSeq(2) Is Nothing Then
                            .PpchChgSeq_3 = VBStrToHPStr(PpchChgSeq(2).PadRight(2), 2)
                        Else
                            .PpchChgSeq_3 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PpchChgSeq(3) Is Nothing Then
                            .PpchChgSeq_4 = VBStrToHPStr(PpchChgSeq(3).PadRight(2), 2)
                        Else
                            .PpchChgSeq_4 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PpchFromVal Is Nothing Then
                            .PpchFromVal = VBStrToHPStr(PpchFromVal.PadRight(40), 40)
                        Else
                            .PpchFromVal = VBStrToHPStr(Space(40), 40)
                        End If
                        If Not PpchToVal Is Nothing Then
                            .PpchToVal = VBStrToHPStr(PpchToVal.PadRight(40), 40)
                        Else
                            .PpchToVal = VBStrToHPStr(Space(40), 40)
                        End If
                        ' Each MiscFlag slot is one character wide, so PadRight(1) only changes an
                        ' empty string, turning "" into " ". A longer value such as "YN" is passed
                        ' whole to the converter.
                        If Not PpchMiscFlag1 Is Nothing Then
                            .PpchMiscFlag1 = VBStrToHPStr(PpchMiscFlag1.PadRight(1), 1)
                        Else
                            .PpchMiscFlag1 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag2 Is Nothing Then
                            .PpchMiscFlag2 = VBStrToHPStr(PpchMiscFlag2.PadRight(1), 1)
                        Else
                            .PpchMiscFlag2 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag3 Is Nothing Then
                            .PpchMiscFlag3 = VBStrToHPStr(PpchMiscFlag3.PadRight(1), 1)
                        Else
                            .PpchMiscFlag3 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag4 Is Nothing Then
                            .PpchMiscFlag4 = VBStrToHPStr(PpchMiscFlag4.PadRight(1), 1)
                        Else
                            .PpchMiscFlag4 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag5 Is Nothing Then
                            .PpchMiscFlag5 = VBStrToHPStr(PpchMiscFlag5.PadRight(1), 1)
                        Else
                            .PpchMiscFlag5 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag6 Is Nothing Then
                            .PpchMiscFlag6 = VBStrToHPStr(PpchMiscFlag6.PadRight(1), 1)
                        Else
                            .PpchMiscFlag6 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag7 Is Nothing Then
                            .PpchMiscFlag7 = VBStrToHPStr(PpchMiscFlag7.PadRight(1), 1)
                        Else
                            .PpchMiscFlag7 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag8 Is Nothing Then
                            .PpchMiscFlag8 = VBStrToHPStr(PpchMiscFlag8.PadRight(1), 1)
                        Else
                            .PpchMiscFlag8 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag9 Is Nothing Then
                            .PpchMiscFlag9 = VBStrToHPStr(PpchMiscFlag9.PadRight(1), 1)
                        Else
                            .PpchMiscFlag9 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag10 Is Nothing Then
                            .PpchMiscFlag10 = VBStrToHPStr(PpchMiscFlag10.PadRight(1), 1)
                        Else
                            .PpchMiscFlag10 = VBStrToHPStr(Space(1), 1)
                        End If

                        ' Dates are not null-checked here. They go straight to the unsigned-number
                        ' converter, whereas the other layout uses VBDateToCOMP for the same
                        ' fields.
                        .PpchMiscDate = VBDateToHPUnsignedNum(PpchMiscDate)
                        If Not PpchComment Is Nothing Then
                            .PpchComment = VBStrToHPStr(PpchComment.PadRight(30), 30)
                        Else
                            .PpchComment = VBStrToHPStr(Space(30), 30)
                        End If
                        If Not PpchAuditId Is Nothing Then
                            ' AuditId occupies 8 characters in this layout, while the other layout
                            ' gives it only 4.
                            .PpchAuditId = VBStrToHPStr(PpchAuditId.PadRight(8), 8)
                        Else
                            .PpchAuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        .PpchAuditDate = VBDateToHPUnsignedNum(PpchAuditDate)
                        ' The audit time is converted with the same 8 and 0 arguments as the other
                        ' layout, but into the unsigned-number form rather than COMP.
                        .PpchAuditTime = VarToHPUnsignedNum(PpchAuditTime, 8, 0)


                        ' The buffer's AsString is read only after every field above has been set.
                        ' Moving this line earlier would return a string built from whatever the
                        ' buffer held before.
                        RetVar = sQDBIInt.AsString
                    End With

                Catch ex As Exception
                    '-- Log and display error message
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_CHANGE_LOG." + "  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' The message box is shown first and blocks until it is dismissed, then an
                    ' ApplicationException is thrown. The new exception carries only the original
                    ' message and stack trace as text; the original exception is not attached as
                    ' its inner exception.
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_CHANGE_LOG." + "  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                ' This branch serves every format other than "QDBI". It writes the same fields in
                ' the same order, plus DiNo2 and LogType2, with different widths or converters for
                ' DiNo, AuditId and the date and time values.
                Try

                    With sHPInt
                        If Not PpchDiNo Is Nothing Then
                            ' Here DiNo is a plain 2-character string, so "7" is sent as "7 "
                            ' rather than through InflateString.
                            .PpchDiNo = VBStrToHPStr(PpchDiNo.PadRight(2), 2)
                        Else
                            .PpchDiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PpchLogType Is Nothing Then
                            .PpchLogType = VBStrToHPStr(PpchLogType.PadRight(4), 4)
                        Else
                            .PpchLogType = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not PpchLogValue Is Nothing Then
                            .PpchLogValue = VBStrToHPStr(PpchLogValue.PadRight(20), 20)
                        Else
                            .PpchLogValue = VBStrToHPStr(Space(20), 20)
                        End If
                        ' DiNo2 and LogType2 exist only in this layout, and the QDBI branch never
                        ' reads them. Their widths, 2 and 4, match DiNo and LogType.
                        If Not PpchDiNo2 Is Nothing Then
                            .PpchDiNo2 = VBStrToHPStr(PpchDiNo2.PadRight(2), 2)
                        Else
                            .PpchDiNo2 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PpchLogType2 Is Nothing Then
                            .PpchLogType2 = VBStrToHPStr(PpchLogType2.PadRight(4), 4)
                        Else
                            .PpchLogType2 = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not PpchSource Is Nothing Then
                            .PpchSource = VBStrToHPStr(PpchSource.PadRight(8), 8)
                        Else
                            .PpchSource = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not PpchEvent Is Nothing Then
                            .PpchEvent = VBStrToHPStr(PpchEvent.PadRight(10), 10)
                        Else
                            .PpchEvent = VBStrToHPStr(Space(10), 10)
                        End If
                        ' The four change-sequence elements are mapped exactly as in the QDBI
                        ' branch, so any change to one branch's mapping usually needs the same
                        ' change in the other.
                        If Not PpchChgSeq(0) Is Nothing Then
                            .PpchChgSeq_1 = VBStrToHPStr(PpchChgSeq(0).PadRight(2), 2)
                        Else
                            .PpchChgSeq_1 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PpchChgSeq(1) Is Nothing Then
                            .PpchChgSeq_2 = VBStrToHPStr(PpchChgSeq(1).PadRight(2), 2)
                        Else
                            .PpchChgSeq_2 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PpchChgSeq(2) Is Nothing Then
                            .PpchChgSeq_3 = VBStrToHPStr(PpchChgSeq(2).PadRight(2), 2)
                        Else
                            .PpchChgSeq_3 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PpchChgSeq(3) Is Nothing Then
                            .PpchChgSeq_4 = VBStrToHPStr(PpchChgSeq(3).PadRight(2), 2)
                        Else
                            .PpchChgSeq_4 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PpchFromVal Is Nothing Then
                            .PpchFromVal = VBStrToHPStr(PpchFromVal.PadRight(40), 40)
                        Else
                            .PpchFromVal = VBStrToHPStr(Space(40), 40)
                        End If
                        If Not PpchToVal Is Nothing Then
                            .PpchToVal = VBStrToHPStr(PpchToVal.PadRight(40), 40)
                        Else
                            .PpchToVal = VBStrToHPStr(Space(40), 40)
                        End If
                        If Not PpchMiscFlag1 Is Nothing Then
                            .PpchMiscFlag1 = VBStrToHPStr(PpchMiscFlag1.PadRight(1), 1)
                        Else
                            .PpchMiscFlag1 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag2 Is Nothing Then
                            .PpchMiscFlag2 = VBStrToHPStr(PpchMiscFlag2.PadRight(1), 1)
                        Else
                            .PpchMiscFlag2 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag3 Is Nothing Then
                            .PpchMiscFlag3 = VBStrToHPStr(PpchMiscFlag3.PadRight(1), 1)
                        Else
                            .PpchMiscFlag3 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag4 Is Nothing Then
                            .PpchMiscFlag4 = VBStrToHPStr(PpchMiscFlag4.PadRight(1), 1)
                        Else
                            .PpchMiscFlag4 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag5 Is Nothing Then
                            .PpchMiscFlag5 = VBStrToHPStr(PpchMiscFlag5.PadRight(1), 1)
                        Else
                            .PpchMiscFlag5 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag6 Is Nothing Then
                            .PpchMiscFlag6 = VBStrToHPStr(PpchMiscFlag6.PadRight(1), 1)
                        Else
                            .PpchMiscFlag6 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag7 Is Nothing Then
                            .PpchMiscFlag7 = VBStrToHPStr(PpchMiscFlag7.PadRight(1), 1)
                        Else
                            .PpchMiscFlag7 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag8 Is Nothing Then
                            .PpchMiscFlag8 = VBStrToHPStr(PpchMiscFlag8.PadRight(1), 1)
                        Else
                            .PpchMiscFlag8 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag9 Is Nothing Then
                            .PpchMiscFlag9 = VBStrToHPStr(PpchMiscFlag9.PadRight(1), 1)
                        Else
                            .PpchMiscFlag9 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpchMiscFlag10 Is Nothing Then
                            .PpchMiscFlag10 = VBStrToHPStr(PpchMiscFlag10.PadRight(1), 1)
                        Else
                            .PpchMiscFlag10 = VBStrToHPStr(Space(1), 1)
                        End If

                        ' In this layout, dates are encoded by VBDateToCOMP instead of the
                        ' unsigned-number converter, and they are likewise not null-checked before
                        ' conversion.
                        .PpchMiscDate = VBDateToCOMP(PpchMiscDate)
                        If Not PpchComment Is Nothing Then
                            .PpchComment = VBStrToHPStr(PpchComment.PadRight(30), 30)
                        Else
                            .PpchComment = VBStrToHPStr(Space(30), 30)
                        End If
                        If Not PpchAuditId Is Nothing Then
                            ' AuditId is only 4 wide here. An 8-character value such as one that
                            ' fits the QDBI slot is passed whole after PadRight(4) leaves it
                            ' unchanged, so its final length depends on the converter.
                            .PpchAuditId = VBStrToHPStr(PpchAuditId.PadRight(4), 4)
                        Else
                            .PpchAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        .PpchAuditDate = VBDateToCOMP(PpchAuditDate)
                        ' VarToCOMP receives the same 8 and 0 arguments that the QDBI branch
                        ' passes to VarToHPUnsignedNum. Only the encoding differs.
                        .PpchAuditTime = VarToCOMP(PpchAuditTime, 8, 0)


                        ' As in the QDBI branch, the string comes from the fully populated buffer,
                        ' so this must stay after the last field assignment.
                        RetVar = sHPInt.AsString
                    End With

                Catch ex As Exception
                    '-- Log and display error message
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_CHANGE_LOG." + "  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' This handler is identical to the QDBI one, so a caller cannot tell from the
                    ' message which layout failed. It sees only the class and structure names plus
                    ' the original text.
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_CHANGE_LOG." + "  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
            ' The returned string's length and encoding depend entirely on which buffer produced
            ' it, so callers must pass the same format string that the reader of the string
            ' expects.
            Return RetVar
        End Function


    End Structure


End Class
