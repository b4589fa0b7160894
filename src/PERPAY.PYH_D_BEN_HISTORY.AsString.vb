' Converts one PYH_D_BEN_HISTORY record between its member fields and a fixed-layout text record,
' in one of two layouts chosen by a format string: "QDBI", or the layout held in sHPInt for any
' other value. AsString fills the matching buffer field (sQDBIInt or sHPInt) from the record's
' members through QSSHPNET converters and returns that buffer's own AsString. FromString parses
' text into the same buffer and copies it out into a new record. Both buffers are fields of the
' structure, so either call overwrites them as a side effect. The two interface methods at the end
' forward to AsString and FromString.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure PYH_D_BEN_HISTORY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Each string member is padded to its layout width, or replaced by that many spaces when
        ''' Nothing, before conversion. Numeric and date members go straight to the numeric
        ''' converters with their digit counts. Any failure shows a message box and then throws an
        ''' ApplicationException carrying the text of the original message and stack trace.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Const cMe As String = "public AsString"
            ' The match ignores case and surrounding spaces, so " qdbi " selects the QDBI layout.
            ' Every other value, including an empty string, falls to the Case Else layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Only members that exist in the QDBI layout are written here. DbhSsn0,
                        ' DbhDiNo, DbhYrNo, DbhDist, DbhYear, DbhWrNo, DbhClassDiNo, DbhClassYrNo
                        ' and DbhRfu50 have no place in it and are ignored.
                        With sQDBIInt
                            ' The Nothing check is needed because calling PadRight on Nothing
                            ' throws. The Else branch supplies blanks of the same width, so the
                            ' converter always receives a value.
                            If Not IsNothing(Me.DbhDiSsn) Then
                                ' In this layout the field is three characters wide, against two
                                ' in the other layout. FromString reads it back through
                                ' DeflateString with width 2.
                                .DbhDiSsn = QSSHPNET.InflateString(Me.DbhDiSsn.PadRight(3), 3, "0", False).ToCharArray
                            Else
                                .DbhDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                            End If
                            ' Nine digits with no decimals. The largest such value, 999,999,999,
                            ' still fits in the Integer that FromString converts it back into.
                            .DbhSsn = (QSSHPNET.VarToHPUnsignedNum(CType(Me.DbhSsn, Object), 9, 0)).ToCharArray
                            If Not IsNothing(Me.DbhYearNo) Then
                                ' The year goes through a year-specific converter with the pattern
                                ' "XXXX", four characters wide here. The other layout stores a
                                ' plain two-character string, and FromString reads this one back
                                ' with the pattern "XX".
                                .DbhYearNo = QSSHPNET.VBStrToQDBIYear(Me.DbhYearNo.PadRight(4), "XXXX").ToCharArray
                            Else
                                .DbhYearNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                            End If
                            If Not IsNothing(Me.DbhWrNoKey) Then
                                .DbhWrNoKey = QSSHPNET.VBStrToHPStr(Me.DbhWrNoKey.PadRight(8), 8).ToCharArray
                            Else
                                .DbhWrNoKey = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhAcctclass) Then
                                ' PadRight never shortens a string, so a value longer than 50
                                ' characters reaches the converter at full length, with width 50
                                ' passed alongside. "ABC" arrives as ABC followed by 47 spaces.
                                .DbhAcctclass = QSSHPNET.VBStrToHPStr(Me.DbhAcctclass.PadRight(50), 50).ToCharArray
                            Else
                                .DbhAcctclass = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhPlSeqNo) Then
                                .DbhPlSeqNo = QSSHPNET.VBStrToHPStr(Me.DbhPlSeqNo.PadRight(2), 2).ToCharArray
                            Else
                                .DbhPlSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhAcSeqNo) Then
                                .DbhAcSeqNo = QSSHPNET.VBStrToHPStr(Me.DbhAcSeqNo.PadRight(2), 2).ToCharArray
                            Else
                                .DbhAcSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhClassNo) Then
                                .DbhClassNo = QSSHPNET.VBStrToHPStr(Me.DbhClassNo.PadRight(2), 2).ToCharArray
                            Else
                                .DbhClassNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhAuditId) Then
                                .DbhAuditId = QSSHPNET.VBStrToHPStr(Me.DbhAuditId.PadRight(8), 8).ToCharArray
                            Else
                                .DbhAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Date and time use the unsigned-number converters here but COMP
                            ' converters in the other layout, so the same values are encoded
                            ' differently in the two records.
                            .DbhAuditDate = (QSSHPNET.VBDateToHPUnsignedNum(Me.DbhAuditDate)).ToCharArray
                            .DbhAuditTime = (QSSHPNET.VarToHPUnsignedNum(CType(Me.DbhAuditTime, Object), 8, 0)).ToCharArray
                            If Not IsNothing(Me.DbhVdNo) Then
                                .DbhVdNo = QSSHPNET.VBStrToHPStr(Me.DbhVdNo.PadRight(4), 4).ToCharArray
                            Else
                                .DbhVdNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' The benefit amount is passed with 5 and 2, matching the 2 that
                            ' FromString hands to QDBISignedNumToVar when reading it back. It uses
                            ' the signed converter, while SSN and time use the unsigned one.
                            .DbhBenefitAmt = (QSSHPNET.VarToQDBISignedNum(CType(Me.DbhBenefitAmt, Object), 5, 2)).ToCharArray
                            If Not IsNothing(Me.DbhGrossType) Then
                                .DbhGrossType = QSSHPNET.VBStrToHPStr(Me.DbhGrossType.PadRight(2), 2).ToCharArray
                            Else
                                .DbhGrossType = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If

                            ' The returned text comes from the buffer's own AsString over the
                            ' fields just set. sQDBIInt keeps these values after the call returns.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch e As Exception
                        ' MsgBox shows a modal dialog, so the throw below waits until the dialog
                        ' is dismissed. The new exception carries only the message and stack-trace
                        ' text; the original exception object is not passed as its inner
                        ' exception.
                        MsgBox("Error in " & cMe & ".  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        Throw New ApplicationException("Error in " & cMe & ".  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
                ' This layout holds the full member set, including DbhSsn0 and DbhRfu50. It uses
                ' narrower text widths than the QDBI layout for some members.
                Case Else
                    Try
                        With sHPInt
                            If Not IsNothing(Me.DbhDiSsn) Then
                                ' Two characters wide here, not three as in the QDBI branch.
                                .DbhDiSsn = QSSHPNET.VBStrToHPStr(Me.DbhDiSsn.PadRight(2), 2).ToCharArray
                            Else
                                .DbhDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' DbhSsn0 is written only in this layout, as a single digit with no
                            ' decimals.
                            .DbhSsn0 = (QSSHPNET.VarToHPUnsignedNum(CType(Me.DbhSsn0, Object), 1, 0)).ToCharArray
                            .DbhSsn = (QSSHPNET.VarToHPUnsignedNum(CType(Me.DbhSsn, Object), 9, 0)).ToCharArray
                            If Not IsNothing(Me.DbhYearNo) Then
                                .DbhYearNo = QSSHPNET.VBStrToHPStr(Me.DbhYearNo.PadRight(2), 2).ToCharArray
                            Else
                                .DbhYearNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhDiNo) Then
                                .DbhDiNo = QSSHPNET.VBStrToHPStr(Me.DbhDiNo.PadRight(2), 2).ToCharArray
                            Else
                                .DbhDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhYrNo) Then
                                .DbhYrNo = QSSHPNET.VBStrToHPStr(Me.DbhYrNo.PadRight(2), 2).ToCharArray
                            Else
                                .DbhYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhWrNoKey) Then
                                .DbhWrNoKey = QSSHPNET.VBStrToHPStr(Me.DbhWrNoKey.PadRight(8), 8).ToCharArray
                            Else
                                .DbhWrNoKey = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhDist) Then
                                .DbhDist = QSSHPNET.VBStrToHPStr(Me.DbhDist.PadRight(2), 2).ToCharArray
                            Else
                                .DbhDist = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhYear) Then
                                .DbhYear = QSSHPNET.VBStrToHPStr(Me.DbhYear.PadRight(2), 2).ToCharArray
                            Else
                                .DbhYear = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhAcctclass) Then
                                ' Forty characters here against fifty in the QDBI branch, so the
                                ' two layouts do not allow the same length for this member.
                                .DbhAcctclass = QSSHPNET.VBStrToHPStr(Me.DbhAcctclass.PadRight(40), 40).ToCharArray
                            Else
                                .DbhAcctclass = QSSHPNET.VBStrToHPStr(Space(40), 40).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhWrNo) Then
                                .DbhWrNo = QSSHPNET.VBStrToHPStr(Me.DbhWrNo.PadRight(8), 8).ToCharArray
                            Else
                                .DbhWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhPlSeqNo) Then
                                .DbhPlSeqNo = QSSHPNET.VBStrToHPStr(Me.DbhPlSeqNo.PadRight(2), 2).ToCharArray
                            Else
                                .DbhPlSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhAcSeqNo) Then
                                .DbhAcSeqNo = QSSHPNET.VBStrToHPStr(Me.DbhAcSeqNo.PadRight(2), 2).ToCharArray
                            Else
                                .DbhAcSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhClassDiNo) Then
                                .DbhClassDiNo = QSSHPNET.VBStrToHPStr(Me.DbhClassDiNo.PadRight(2), 2).ToCharArray
                            Else
                                .DbhClassDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhClassYrNo) Then
                                .DbhClassYrNo = QSSHPNET.VBStrToHPStr(Me.DbhClassYrNo.PadRight(2), 2).ToCharArray
                            Else
                                .DbhClassYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhClassNo) Then
                                .DbhClassNo = QSSHPNET.VBStrToHPStr(Me.DbhClassNo.PadRight(2), 2).ToCharArray
                            Else
                                .DbhClassNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhAuditId) Then
                                ' AuditId is four characters wide here but eight in the QDBI
                                ' branch.
                                .DbhAuditId = QSSHPNET.VBStrToHPStr(Me.DbhAuditId.PadRight(4), 4).ToCharArray
                            Else
                                .DbhAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' COMP converters replace the unsigned-number ones used for date and
                            ' time in the QDBI branch. Time keeps the same 8 digits and 0
                            ' decimals.
                            .DbhAuditDate = (QSSHPNET.VBDateToCOMP(Me.DbhAuditDate)).ToCharArray
                            .DbhAuditTime = (QSSHPNET.VarToCOMP(CType(Me.DbhAuditTime, Object), 8, 0)).ToCharArray
                            If Not IsNothing(Me.DbhVdNo) Then
                                .DbhVdNo = QSSHPNET.VBStrToHPStr(Me.DbhVdNo.PadRight(4), 4).ToCharArray
                            Else
                                .DbhVdNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' COMP3 with the same 5 and 2 as the QDBI branch. FromString passes 5
                            ' and 2 to COMP3ToVar to read it back.
                            .DbhBenefitAmt = (QSSHPNET.VarToCOMP3(CType(Me.DbhBenefitAmt, Object), 5, 2)).ToCharArray
                            If Not IsNothing(Me.DbhGrossType) Then
                                .DbhGrossType = QSSHPNET.VBStrToHPStr(Me.DbhGrossType.PadRight(2), 2).ToCharArray
                            Else
                                .DbhGrossType = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not IsNothing(Me.DbhRfu50) Then
                                ' Written only in this layout, at 48 characters. FromString
                                ' likewise reads it back only in its Case Else branch.
                                .DbhRfu50 = QSSHPNET.VBStrToHPStr(Me.DbhRfu50.PadRight(48), 48).ToCharArray
                            Else
                                .DbhRfu50 = QSSHPNET.VBStrToHPStr(Space(48), 48).ToCharArray
                            End If

                            ' As in the QDBI branch, sHPInt keeps these values after the call
                            ' until FromString or another AsString overwrites them.
                            AsString = sHPInt.AsString
                        End With
                    Catch e As Exception
                        MsgBox("Error in " & cMe & ".  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        Throw New ApplicationException("Error in " & cMe & ".  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
            End Select
        End Function
        ''' <summary>
        ''' Returns a new record rather than changing Me's members; only the sQDBIInt or sHPInt
        ''' buffer field is overwritten. The format string is matched as in AsString, so text must
        ''' be parsed with the same format value that produced it. Members with no source in the
        ''' chosen layout keep whatever the constructor call below gives them.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As PYH_D_BEN_HISTORY
            Const cMe As String = "Public FromString"
            Try
                ' The record is built with the Nothing argument. In the QDBI case, DbhSsn0 and
                ' DbhRfu50 are never assigned and so keep their constructed values.
                Dim liRet As New PYH_D_BEN_HISTORY(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The buffer's FromString result is stored back in the field, replacing
                        ' whatever a previous AsString left there.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With liRet
                            ' Deflates the three-character field to two characters, against the
                            ' width-3 InflateString call in AsString.
                            .DbhDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.DbhDiSsn), 2, "0", True)
                            .DbhSsn = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DbhSsn), 0), Integer)
                            .DbhYearNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.DbhYearNo), "XX")
                            ' The QDBI layout has no separate fields for these members. DbhDiNo,
                            ' DbhDist and DbhClassDiNo are all filled from DbhDiSsn, and DbhYrNo,
                            ' DbhYear and DbhClassYrNo all from DbhYearNo. After a QDBI read, each
                            ' of these groups holds equal values.
                            .DbhDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DbhDiSsn), 2, "0", True)
                            .DbhYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.DbhYearNo), "XX")
                            .DbhWrNoKey = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DbhWrNoKey))
                            .DbhDist = QSSHPNET.DeflateString(New String(sQDBIInt.DbhDiSsn), 2, "0", True)
                            .DbhYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.DbhYearNo), "XX")
                            .DbhAcctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DbhAcctclass))
                            ' DbhWrNo also comes from DbhWrNoKey, so both members match after a
                            ' QDBI read.
                            .DbhWrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DbhWrNoKey))
                            .DbhPlSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DbhPlSeqNo))
                            .DbhAcSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DbhAcSeqNo))
                            .DbhClassDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DbhDiSsn), 2, "0", True)
                            .DbhClassYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.DbhYearNo), "XX")
                            .DbhClassNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DbhClassNo))
                            .DbhAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DbhAuditId))
                            ' Date and time are read with the unsigned-number converters that
                            ' AsString used when writing this layout.
                            .DbhAuditDate = CType(QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DbhAuditDate)), Date)
                            .DbhAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DbhAuditTime), 0), Integer)
                            .DbhVdNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DbhVdNo))
                            ' Only the decimal count 2 is passed here, and CType then turns the
                            ' result into a Double.
                            .DbhBenefitAmt = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DbhBenefitAmt), 2), Double)
                            .DbhGrossType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DbhGrossType))
                        End With
                    Case Else
                        ' The other layout follows the same pattern: the buffer is parsed and
                        ' replaced, then each member is read from its own field, with no shared
                        ' sources.
                        sHPInt = sHPInt.FromString(str)
                        With liRet
                            .DbhDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhDiSsn))
                            ' A single digit converted to Integer. Only this branch sets DbhSsn0.
                            .DbhSsn0 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DbhSsn0), 0), Integer)
                            .DbhSsn = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DbhSsn), 0), Integer)
                            .DbhYearNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhYearNo))
                            .DbhDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhDiNo))
                            .DbhYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhYrNo))
                            .DbhWrNoKey = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhWrNoKey))
                            .DbhDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhDist))
                            .DbhYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhYear))
                            .DbhAcctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhAcctclass))
                            .DbhWrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhWrNo))
                            .DbhPlSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhPlSeqNo))
                            .DbhAcSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhAcSeqNo))
                            .DbhClassDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhClassDiNo))
                            .DbhClassYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhClassYrNo))
                            .DbhClassNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhClassNo))
                            .DbhAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhAuditId))
                            .DbhAuditDate = CType(QSSHPNET.COMPToVBDate(New String(sHPInt.DbhAuditDate)), Date)
                            .DbhAuditTime = CType(QSSHPNET.COMPToVar(New String(sHPInt.DbhAuditTime), 0), Integer)
                            .DbhVdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhVdNo))
                            ' Reads with the same 5 and 2 that VarToCOMP3 used in AsString.
                            .DbhBenefitAmt = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.DbhBenefitAmt), 5, 2), Double)
                            .DbhGrossType = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhGrossType))
                            .DbhRfu50 = QSSHPNET.HPStrToVBStr(New String(sHPInt.DbhRfu50))
                        End With
                End Select
                ' Assigned inside Try, so on failure no value is returned and the Catch below
                ' throws instead.
                FromString = liRet
            Catch e As Exception
                ' Same reporting as AsString: a modal dialog, then an ApplicationException holding
                ' only the text.
                MsgBox("Error in " & cMe & ".  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in " & cMe & ".  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is not used. The result always comes from Me, so passing a different
        ''' record still serializes this one.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ObjectToString = Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns the record parsed from str. Me's members stay unchanged, although FromString
        ''' overwrites its buffer fields.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            StringToObject = Me.FromString(str, DataFormatString)
        End Function

    End Structure

End Class
