' Converts a BATCH record between its .NET field values and one of two fixed-width text layouts,
' chosen by a format name: "QDBI" selects the sQDBIInt layout and any other name selects the
' sHPInt layout. AsString copies each field into the chosen layout through QSSHPNET encoders and
' returns that layout's text. FromString parses text into the same layout and decodes each field
' back into a new BATCH. GetSize reports the marshalled byte size of the layout that the same name
' selects. GetSize is Shared yet reads sQDBIInt and sHPInt, so these are shared working buffers
' rather than per-value state, and each conversion overwrites what the previous one left there.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
    Partial Public Structure BATCH
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Returns the unmanaged size of the layout that the format name selects, so it agrees with
        ''' the choice AsString and FromString make for the same name. Any name other than QDBI, an
        ''' empty one included, gives the sHPInt size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The text is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects
            ' that size here.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the layout value's unmanaged form, so the result
                    ' follows the layout's declared field sizes and marshalling attributes.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' A failure is first shown to the user in a message box and then raised again
                    ' as an ApplicationException. That exception's text carries the original
                    ' message and stack trace, but the original exception is not attached as
                    ' InnerException. The other catch blocks in this structure follow the same
                    ' pattern.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>BATCH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>BATCH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>BATCH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>BATCH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function
        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' The format name is normalised once here. The result picks one of two branches, and
            ' these write different layouts and sometimes use different encoders for the same
            ' field.
            Dim s As String = Trim(UCase(DataFormatString))
            If s = "QDBI" Then
                Try
                    ' The fields below are written into the shared sQDBIInt, and its text is
                    ' produced only after all of them are set.
                    With sQDBIInt
                        ' Each string field follows the same pattern. A Nothing value is replaced
                        ' by spaces of the field's width, and a present value is padded on the
                        ' right to that width before encoding. PadRight only lengthens, so No =
                        ' "12" becomes "12  ", while a longer value such as "123456" reaches the
                        ' encoder at its full six characters.
                        If RefDist IsNot Nothing Then
                            ' In this layout RefDist is 3 characters wide and passes through
                            ' InflateString with a "0" fill. The HP layout stores it as a plain
                            ' 2-character string. FromString reverses this step with DeflateString
                            ' to 2 characters.
                            .RefDist = CType(QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False), Char())
                        Else
                            .RefDist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If RefYear IsNot Nothing Then
                            ' RefYear is padded to 4 characters and encoded by VBStrToQDBIYear
                            ' with the "XXXX" pattern. On reading, QDBIYearToVBStr with "XX" turns
                            ' it back into the 2-character form that the HP layout stores
                            ' directly.
                            .RefYear = CType(QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX"), Char())
                        Else
                            .RefYear = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                        End If
                        ' No, Desc, Kind, Status, OverrideDd, XDateCtl and Rfu have the same width
                        ' and encoder in both branches. Only RefDist, RefYear, AuditId, the dates
                        ' and AuditTime differ between the layouts.
                        If No IsNot Nothing Then
                            .No = CType(QSSHPNET.VBStrToHPStr(No.PadRight(4), 4), Char())
                        Else
                            .No = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Desc IsNot Nothing Then
                            .Desc = CType(QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30), Char())
                        Else
                            .Desc = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If Kind IsNot Nothing Then
                            .Kind = CType(QSSHPNET.VBStrToHPStr(Kind.PadRight(1), 1), Char())
                        Else
                            .Kind = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Status IsNot Nothing Then
                            .Status = CType(QSSHPNET.VBStrToHPStr(Status.PadRight(1), 1), Char())
                        Else
                            .Status = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' In this layout all seven dates are encoded with VBDateToHPUnsignedNum.
                        ' The HP branch uses VBDateToCOMP for these five and keeps
                        ' VBDateToHPUnsignedNum only for the two XDue dates.
                        .DateOpen = CType(QSSHPNET.VBDateToHPUnsignedNum(DateOpen), Char())
                        .DateClosed = CType(QSSHPNET.VBDateToHPUnsignedNum(DateClosed), Char())
                        .DateReleased = CType(QSSHPNET.VBDateToHPUnsignedNum(DateReleased), Char())
                        .DatePaid = CType(QSSHPNET.VBDateToHPUnsignedNum(DatePaid), Char())
                        .DateHeld = CType(QSSHPNET.VBDateToHPUnsignedNum(DateHeld), Char())
                        ' AuditId is 8 characters wide here but only 4 in the HP layout.
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' AuditTime is numeric and has no Nothing check. It goes through
                        ' VarToHPUnsignedNum with 8 and 0, while the HP branch passes the same
                        ' arguments to VarToCOMP.
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                        If OverrideDd IsNot Nothing Then
                            .OverrideDd = CType(QSSHPNET.VBStrToHPStr(OverrideDd.PadRight(1), 1), Char())
                        Else
                            .OverrideDd = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If XDateCtl IsNot Nothing Then
                            .XDateCtl = CType(QSSHPNET.VBStrToHPStr(XDateCtl.PadRight(1), 1), Char())
                        Else
                            .XDateCtl = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        .XDueDateClosed = CType(QSSHPNET.VBDateToHPUnsignedNum(XDueDateClosed), Char())
                        .XDueDateLast = CType(QSSHPNET.VBDateToHPUnsignedNum(XDueDateLast), Char())
                        If Rfu IsNot Nothing Then
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(Rfu.PadRight(4), 4), Char())
                        Else
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' The QDBI layout names its spare flags FlagRfu3 and FlagRfu4, and the HP
                        ' layout names them RfuFlag3 and RfuFlag4. Each branch writes and reads
                        ' only its own pair, so a value set on the other pair is not carried
                        ' through a conversion.
                        If FlagRfu3 IsNot Nothing Then
                            .FlagRfu3 = CType(QSSHPNET.VBStrToHPStr(FlagRfu3.PadRight(1), 1), Char())
                        Else
                            .FlagRfu3 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If FlagRfu4 IsNot Nothing Then
                            .FlagRfu4 = CType(QSSHPNET.VBStrToHPStr(FlagRfu4.PadRight(1), 1), Char())
                        Else
                            .FlagRfu4 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                    End With
                    ' The output comes from the layout's own AsString. Its field order and total
                    ' length are therefore fixed by the sQDBIInt declaration, not by the order of
                    ' the assignments above.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>BATCH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>BATCH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP layout adds DiNo and YrNo as separate 2-character fields. The QDBI
                    ' branch has no place for them and drops them when writing.
                    With sHPInt
                        If RefDist IsNot Nothing Then
                            .RefDist = CType(QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2), Char())
                        Else
                            .RefDist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If RefYear IsNot Nothing Then
                            .RefYear = CType(QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2), Char())
                        Else
                            .RefYear = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If No IsNot Nothing Then
                            .No = CType(QSSHPNET.VBStrToHPStr(No.PadRight(4), 4), Char())
                        Else
                            .No = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If DiNo IsNot Nothing Then
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                        Else
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If YrNo IsNot Nothing Then
                            .YrNo = CType(QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2), Char())
                        Else
                            .YrNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Desc IsNot Nothing Then
                            .Desc = CType(QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30), Char())
                        Else
                            .Desc = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If Kind IsNot Nothing Then
                            .Kind = CType(QSSHPNET.VBStrToHPStr(Kind.PadRight(1), 1), Char())
                        Else
                            .Kind = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Status IsNot Nothing Then
                            .Status = CType(QSSHPNET.VBStrToHPStr(Status.PadRight(1), 1), Char())
                        Else
                            .Status = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' The five main dates are encoded as COMP values here. XDueDateClosed and
                        ' XDueDateLast further down still use VBDateToHPUnsignedNum, as in the
                        ' QDBI branch.
                        .DateOpen = CType(QSSHPNET.VBDateToCOMP(DateOpen), Char())
                        .DateClosed = CType(QSSHPNET.VBDateToCOMP(DateClosed), Char())
                        .DateReleased = CType(QSSHPNET.VBDateToCOMP(DateReleased), Char())
                        .DatePaid = CType(QSSHPNET.VBDateToCOMP(DatePaid), Char())
                        .DateHeld = CType(QSSHPNET.VBDateToCOMP(DateHeld), Char())
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                        If OverrideDd IsNot Nothing Then
                            .OverrideDd = CType(QSSHPNET.VBStrToHPStr(OverrideDd.PadRight(1), 1), Char())
                        Else
                            .OverrideDd = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If XDateCtl IsNot Nothing Then
                            .XDateCtl = CType(QSSHPNET.VBStrToHPStr(XDateCtl.PadRight(1), 1), Char())
                        Else
                            .XDateCtl = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' RfuFlag3 and RfuFlag4 are assigned before the XDue dates here and after
                        ' them in the QDBI branch. This does not affect the output, because
                        ' placement comes from the layout declaration.
                        If RfuFlag3 IsNot Nothing Then
                            .RfuFlag3 = CType(QSSHPNET.VBStrToHPStr(RfuFlag3.PadRight(1), 1), Char())
                        Else
                            .RfuFlag3 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If RfuFlag4 IsNot Nothing Then
                            .RfuFlag4 = CType(QSSHPNET.VBStrToHPStr(RfuFlag4.PadRight(1), 1), Char())
                        Else
                            .RfuFlag4 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        .XDueDateClosed = CType(QSSHPNET.VBDateToHPUnsignedNum(XDueDateClosed), Char())
                        .XDueDateLast = CType(QSSHPNET.VBDateToHPUnsignedNum(XDueDateLast), Char())
                        If Rfu IsNot Nothing Then
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(Rfu.PadRight(4), 4), Char())
                        Else
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                    End With
                    ' As with the QDBI branch, the text and its length come from the sHPInt
                    ' layout's own AsString.
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>BATCH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>BATCH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Parses str with the selected layout's FromString, leaves the parsed layout in the shared
        ''' buffer, and decodes each field into a fresh BATCH. The value this method is called on is
        ''' not changed, so callers must use the returned value.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As BATCH
            Try
                ' result starts from the BATCH(Nothing) constructor. Any field a branch does not
                ' assign keeps the value that constructor gives it, for example FlagRfu3 after an
                ' HP read or RfuFlag3 after a QDBI read.
                Dim result As New BATCH(Nothing)
                Dim s As String = Trim(UCase(DataFormatString))
                If s = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' RefDist is deflated from its 3-character stored form to 2 characters with a
                    ' "0" fill, the reverse of the InflateString call in AsString.
                    result.RefDist = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                    result.RefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                    result.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                    ' The QDBI layout has no DiNo or YrNo, so these two are filled by the same
                    ' decoding of the stored RefDist and RefYear text.
                    result.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                    result.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                    result.Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
                    result.Kind = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Kind))
                    result.Status = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Status))
                    ' QDBI dates are decoded with HPUnsignedNumToVBDate, the reverse of the
                    ' VBDateToHPUnsignedNum calls in AsString.
                    result.DateOpen = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateOpen))
                    result.DateClosed = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateClosed))
                    result.DateReleased = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateReleased))
                    result.DatePaid = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DatePaid))
                    result.DateHeld = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateHeld))
                    result.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    ' CInt rounds the decoded number to the nearest integer, sending halves to the
                    ' even neighbour, so 2.5 becomes 2. It throws OverflowException outside the
                    ' Int32 range, and that exception is caught below and rethrown as an
                    ' ApplicationException.
                    result.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                    result.OverrideDd = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OverrideDd))
                    result.XDateCtl = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.XDateCtl))
                    result.XDueDateClosed = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.XDueDateClosed))
                    result.XDueDateLast = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.XDueDateLast))
                    result.Rfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rfu))
                    result.FlagRfu3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FlagRfu3))
                    result.FlagRfu4 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FlagRfu4))
                Else
                    ' The HP branch stores every string field as plain text, so HPStrToVBStr alone
                    ' recovers RefDist, RefYear, DiNo and YrNo without the inflate or year step.
                    sHPInt = sHPInt.FromString(str)
                    result.RefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDist))
                    result.RefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYear))
                    result.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                    result.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    result.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                    result.Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
                    result.Kind = QSSHPNET.HPStrToVBStr(New String(sHPInt.Kind))
                    result.Status = QSSHPNET.HPStrToVBStr(New String(sHPInt.Status))
                    ' HP dates are decoded with COMPToVBDate, matching VBDateToCOMP in AsString.
                    ' The XDue dates below use HPUnsignedNumToVBDate in both layouts.
                    result.DateOpen = QSSHPNET.COMPToVBDate(New String(sHPInt.DateOpen))
                    result.DateClosed = QSSHPNET.COMPToVBDate(New String(sHPInt.DateClosed))
                    result.DateReleased = QSSHPNET.COMPToVBDate(New String(sHPInt.DateReleased))
                    result.DatePaid = QSSHPNET.COMPToVBDate(New String(sHPInt.DatePaid))
                    result.DateHeld = QSSHPNET.COMPToVBDate(New String(sHPInt.DateHeld))
                    result.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    ' AuditTime is read back from COMP and is subject to the same CInt rounding
                    ' and overflow rules as in the QDBI branch.
                    result.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                    result.OverrideDd = QSSHPNET.HPStrToVBStr(New String(sHPInt.OverrideDd))
                    result.XDateCtl = QSSHPNET.HPStrToVBStr(New String(sHPInt.XDateCtl))
                    result.RfuFlag3 = QSSHPNET.HPStrToVBStr(New String(sHPInt.RfuFlag3))
                    result.RfuFlag4 = QSSHPNET.HPStrToVBStr(New String(sHPInt.RfuFlag4))
                    result.XDueDateClosed = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.XDueDateClosed))
                    result.XDueDateLast = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.XDueDateLast))
                    result.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                End If
                Return result
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>BATCH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>BATCH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The string is built from this value's own fields through AsString. obj is not read, so
        ''' passing a different retriever does not change the output.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' The BATCH that FromString returns is converted to the interface type, which boxes the
        ''' structure. Changes made through the returned interface therefore affect only that boxed
        ''' copy.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
End Class
