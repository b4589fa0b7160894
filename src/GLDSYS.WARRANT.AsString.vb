' Converts one WARRANT record between its field values and a fixed-width record string, in one of
' two layouts picked by a format selector: "QDBI", or a second layout for any other selector.
' AsString pads each text field to its layout width, or uses blanks when the field is Nothing. It
' hands each value and its width to a QSSHPNET conversion routine, stores the results in the
' matching record buffer (sQDBIInt or sHPInt), and returns that buffer's AsString. FromString
' reverses the path: the buffer's own FromString splits the string, and each piece is converted
' back into a new WARRANT. Both buffers are fields of this structure, so either direction
' overwrites them, and ObjectToString and StringToObject only delegate to these two methods.
Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS
    Partial Public Structure WARRANT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        '
        '  WARRANT  ******************************************************
        '
        '
        '
        '

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The selector is trimmed and uppercased before matching, so " qdbi " also selects the
            ' QDBI layout; every other value, including an unknown or blank one, falls through to
            ' Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Each field is written into this instance's sQDBIInt buffer, replacing
                        ' whatever an earlier AsString or FromString left there; the buffer's
                        ' AsString at the end reads back exactly these assignments.
                        With sQDBIInt
                            If No IsNot Nothing Then
                                ' PadRight only lengthens: "AB" becomes "AB" plus six blanks,
                                ' eight characters in all, while a value longer than eight passes
                                ' through unchanged along with the width 8, leaving the conversion
                                ' routine to handle it.
                                .No = CType(QSSHPNET.VBStrToHPStr(No.PadRight(8), 8), Char())
                            Else
                                ' A field that is Nothing cannot be padded, so eight blanks are
                                ' sent instead; every text field below follows this same pattern
                                ' with its own width.
                                .No = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If DiNo IsNot Nothing Then
                                ' In this layout DiNo is three characters wide and goes through
                                ' InflateString with "0" and False, while the other layout stores
                                ' it as a plain two-character string; FromString undoes this with
                                ' DeflateString to width 2.
                                .DiNo = CType(QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False), Char())
                            Else
                                .DiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            If YrNo IsNot Nothing Then
                                ' The year slot here is four characters, built by VBStrToQDBIYear
                                ' with the "XXXX" pattern and read back by FromString through
                                ' QDBIYearToVBStr with "XX"; the other layout keeps a
                                ' two-character year.
                                .YrNo = CType(QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX"), Char())
                            Else
                                .YrNo = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                            End If
                            ' Date fields are neither padded nor null-checked; the date value
                            ' itself is handed to the conversion, as for DateStamp, AuditDate and
                            ' ProcessDate below.
                            .DatePaid = CType(QSSHPNET.VBDateToHPUnsignedNum(DatePaid), Char())
                            If Status IsNot Nothing Then
                                .Status = CType(QSSHPNET.VBStrToHPStr(Status.PadRight(1), 1), Char())
                            Else
                                .Status = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Flag IsNot Nothing Then
                                .Flag = CType(QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1), Char())
                            Else
                                .Flag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            .DateStamp = CType(QSSHPNET.VBDateToHPUnsignedNum(DateStamp), Char())
                            If VeNo IsNot Nothing Then
                                .VeNo = CType(QSSHPNET.VBStrToHPStr(VeNo.PadRight(6), 6), Char())
                            Else
                                .VeNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If Ssn IsNot Nothing Then
                                ' Widths differ between the layouts for some fields: Ssn is 9 here
                                ' but 10 in the other layout, and AuditId is 8 here but 4 there,
                                ' so any width change must match the corresponding record buffer.
                                .Ssn = CType(QSSHPNET.VBStrToHPStr(Ssn.PadRight(9), 9), Char())
                            Else
                                .Ssn = CType(QSSHPNET.VBStrToHPStr(Space(9), 9), Char())
                            End If
                            If Name IsNot Nothing Then
                                .Name = CType(QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char())
                            Else
                                .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' Amount is passed with 13 and 2 as its size arguments; FromString
                            ' reads it back with 2 in this layout and with 13 and 2 in the other.
                            .Amount = CType(QSSHPNET.VarToQDBISignedNum(Amount, 13, 2), Char())
                            If Desc IsNot Nothing Then
                                .Desc = CType(QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30), Char())
                            Else
                                .Desc = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                            If AuditId IsNot Nothing Then
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                            Else
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' AuditTime and ProcessTime are passed with 8 and 0 as their size
                            ' arguments, and FromString turns them back into Integer with CInt.
                            .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                            If ReissueNo IsNot Nothing Then
                                .ReissueNo = CType(QSSHPNET.VBStrToHPStr(ReissueNo.PadRight(8), 8), Char())
                            Else
                                .ReissueNo = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .ProcessDate = CType(QSSHPNET.VBDateToHPUnsignedNum(ProcessDate), Char())
                            If ProcessId IsNot Nothing Then
                                .ProcessId = CType(QSSHPNET.VBStrToHPStr(ProcessId.PadRight(4), 4), Char())
                            Else
                                .ProcessId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .ProcessTime = CType(QSSHPNET.VarToHPUnsignedNum(ProcessTime, 8, 0), Char())
                            If RefType IsNot Nothing Then
                                .RefType = CType(QSSHPNET.VBStrToHPStr(RefType.PadRight(2), 2), Char())
                            Else
                                .RefType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If RefDi IsNot Nothing Then
                                .RefDi = CType(QSSHPNET.VBStrToHPStr(RefDi.PadRight(2), 2), Char())
                            Else
                                .RefDi = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If RefYr IsNot Nothing Then
                                .RefYr = CType(QSSHPNET.VBStrToHPStr(RefYr.PadRight(2), 2), Char())
                            Else
                                .RefYr = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If RefNo IsNot Nothing Then
                                .RefNo = CType(QSSHPNET.VBStrToHPStr(RefNo.PadRight(6), 6), Char())
                            Else
                                .RefNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            '
                            AsString = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' On any failure while filling the buffer, a message box shows the
                        ' exception text and stack trace, then an ApplicationException carrying
                        ' the same text is thrown, so the caller still sees the failure once the
                        ' box is closed.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>WARRANT.  message>" &
                                 ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>WARRANT.  message>" &
                                 ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try
                Case Else
                    Try
                        ' Same sequence as the QDBI branch but into sHPInt, with two-character
                        ' DiNo and YrNo, a ten-character Ssn, a four-character AuditId, and the
                        ' COMP-named conversions for dates and numbers.
                        With sHPInt
                            If No IsNot Nothing Then
                                .No = CType(QSSHPNET.VBStrToHPStr(No.PadRight(8), 8), Char())
                            Else
                                .No = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If DiNo IsNot Nothing Then
                                ' DiNo and YrNo stay plain padded strings in this layout, with no
                                ' inflation or year pattern, so the same field values produce
                                ' slots of different lengths in the two layouts.
                                .DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                            Else
                                .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If YrNo IsNot Nothing Then
                                .YrNo = CType(QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2), Char())
                            Else
                                .YrNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' Dates here use VBDateToCOMP rather than the unsigned-number routine
                            ' of the QDBI branch; FromString must use COMPToVBDate on the same
                            ' slots to read them back.
                            .DatePaid = CType(QSSHPNET.VBDateToCOMP(DatePaid), Char())
                            If Status IsNot Nothing Then
                                .Status = CType(QSSHPNET.VBStrToHPStr(Status.PadRight(1), 1), Char())
                            Else
                                .Status = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Flag IsNot Nothing Then
                                .Flag = CType(QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1), Char())
                            Else
                                .Flag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            .DateStamp = CType(QSSHPNET.VBDateToCOMP(DateStamp), Char())
                            If VeNo IsNot Nothing Then
                                .VeNo = CType(QSSHPNET.VBStrToHPStr(VeNo.PadRight(6), 6), Char())
                            Else
                                .VeNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If Ssn IsNot Nothing Then
                                .Ssn = CType(QSSHPNET.VBStrToHPStr(Ssn.PadRight(10), 10), Char())
                            Else
                                .Ssn = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                            End If
                            If Name IsNot Nothing Then
                                .Name = CType(QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char())
                            Else
                                .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' Amount uses VarToCOMP3 with 13 and 2, while AuditTime and
                            ' ProcessTime below use VarToCOMP with 8 and 0; FromString reverses
                            ' them with the matching COMP3ToVar and COMPToVar calls.
                            .Amount = CType(QSSHPNET.VarToCOMP3(Amount, 13, 2), Char())
                            If Desc IsNot Nothing Then
                                .Desc = CType(QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30), Char())
                            Else
                                .Desc = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                            If AuditId IsNot Nothing Then
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                            Else
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                            If ReissueNo IsNot Nothing Then
                                .ReissueNo = CType(QSSHPNET.VBStrToHPStr(ReissueNo.PadRight(8), 8), Char())
                            Else
                                .ReissueNo = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .ProcessDate = CType(QSSHPNET.VBDateToCOMP(ProcessDate), Char())
                            If ProcessId IsNot Nothing Then
                                .ProcessId = CType(QSSHPNET.VBStrToHPStr(ProcessId.PadRight(4), 4), Char())
                            Else
                                .ProcessId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .ProcessTime = CType(QSSHPNET.VarToCOMP(ProcessTime, 8, 0), Char())
                            If RefType IsNot Nothing Then
                                .RefType = CType(QSSHPNET.VBStrToHPStr(RefType.PadRight(2), 2), Char())
                            Else
                                .RefType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If RefDi IsNot Nothing Then
                                .RefDi = CType(QSSHPNET.VBStrToHPStr(RefDi.PadRight(2), 2), Char())
                            Else
                                .RefDi = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If RefYr IsNot Nothing Then
                                .RefYr = CType(QSSHPNET.VBStrToHPStr(RefYr.PadRight(2), 2), Char())
                            Else
                                .RefYr = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If RefNo IsNot Nothing Then
                                .RefNo = CType(QSSHPNET.VBStrToHPStr(RefNo.PadRight(6), 6), Char())
                            Else
                                .RefNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            '
                            AsString = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' Handled the same way as in the QDBI branch; the message text is
                        ' identical in both branches, so it does not show which layout failed.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>WARRANT.  message>" &
                                 ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>WARRANT.  message>" &
                                 ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try

            End Select

        End Function   ' Function AsString

        ''' <summary>
        ''' Returns a new WARRANT built from str; this instance's own fields stay as they were, but
        ''' the layout buffer used for parsing is replaced by the parsed record.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As WARRANT
            Try
                ' tempob starts from the Nothing-argument constructor, and the chosen branch then
                ' assigns every field, so none keeps its starting value when parsing succeeds.
                Dim tempob As New WARRANT(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The buffer's own FromString splits str into its fixed-width slots; each
                        ' slot is a Char array, which New String turns back into text before
                        ' conversion.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' HPStrToVBStr is applied to each plain text slot; whether the blanks that
                        ' AsString padded in come back trimmed depends on that routine.
                        tempob.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                        ' DeflateString with width 2, "0" and True is the counterpart of the
                        ' three-character InflateString call in AsString.
                        tempob.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                        tempob.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                        tempob.DatePaid = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DatePaid))
                        tempob.Status = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Status))
                        tempob.Flag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Flag))
                        tempob.DateStamp = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
                        tempob.VeNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeNo))
                        tempob.Ssn = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ssn))
                        tempob.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                        tempob.Amount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Amount), 2))
                        tempob.Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
                        tempob.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        tempob.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' The time slot is converted with 0 as its second argument and then
                        ' narrowed with CInt to the Integer AuditTime field; ProcessTime below is
                        ' handled the same way.
                        tempob.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                        tempob.ReissueNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReissueNo))
                        tempob.ProcessDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.ProcessDate))
                        tempob.ProcessId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ProcessId))
                        tempob.ProcessTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ProcessTime), 0))
                        tempob.RefType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefType))
                        tempob.RefDi = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefDi))
                        tempob.RefYr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefYr))
                        tempob.RefNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefNo))
                    Case Else
                        ' Same as the QDBI branch but through sHPInt; text slots only pass through
                        ' HPStrToVBStr, with no DiNo deflation or year pattern.
                        sHPInt = sHPInt.FromString(str)
                        tempob.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                        tempob.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                        tempob.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                        tempob.DatePaid = QSSHPNET.COMPToVBDate(New String(sHPInt.DatePaid))
                        tempob.Status = QSSHPNET.HPStrToVBStr(New String(sHPInt.Status))
                        tempob.Flag = QSSHPNET.HPStrToVBStr(New String(sHPInt.Flag))
                        tempob.DateStamp = QSSHPNET.COMPToVBDate(New String(sHPInt.DateStamp))
                        tempob.VeNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeNo))
                        tempob.Ssn = QSSHPNET.HPStrToVBStr(New String(sHPInt.Ssn))
                        tempob.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                        ' COMP3ToVar receives the same 13 and 2 that VarToCOMP3 used in AsString,
                        ' so the two calls must change together.
                        tempob.Amount = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.Amount), 13, 2))
                        tempob.Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
                        tempob.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        tempob.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        tempob.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                        tempob.ReissueNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReissueNo))
                        tempob.ProcessDate = QSSHPNET.COMPToVBDate(New String(sHPInt.ProcessDate))
                        tempob.ProcessId = QSSHPNET.HPStrToVBStr(New String(sHPInt.ProcessId))
                        tempob.ProcessTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.ProcessTime), 0))
                        tempob.RefType = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefType))
                        tempob.RefDi = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDi))
                        tempob.RefYr = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYr))
                        tempob.RefNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefNo))
                End Select
                '
                FromString = tempob
            Catch ex As Exception
                ' Failures in either branch, including a str that the buffer cannot split, are
                ' shown in a message box and rethrown as an ApplicationException with the same
                ' text.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>WARRANT.  message>" &
                            ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>WARRANT.  message>" &
                            ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try

        End Function  '  function FromString

        ''' <summary>
        ''' Serializes this instance through AsString with the given selector, so the returned
        ''' string reflects this structure's own fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses str through FromString and returns the resulting WARRANT as the interface type.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure  ' Structure WARRANT

End Class   ' Class GLDSYS
