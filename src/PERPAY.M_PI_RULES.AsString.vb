Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

	Partial Public Structure M_PI_RULES
		Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds the record text in the QDBI layout or the host layout. PadRight only lengthens a
        ''' value, so a value longer than its width reaches the converter unshortened.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' s receives the text from whichever branch runs, and the result is set from it only
            ' after the If block ends, so both branches return the same way.
            Dim s As String

            ' The format name is trimmed and upper-cased, so " qdbi " also selects QDBI. Any other
            ' value, including an empty one, selects the host layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' Any failure while filling or serialising the QDBI buffer is caught below. This
                ' includes a missing or too short MprTermSeq array.
                Try
                    ' Member assignments here write into sQDBIInt itself. The text is later read
                    ' from that same variable, so every value set in this block reaches the
                    ' output.
                    With sQDBIInt
                        ' QDBI holds DiNo in 3 characters with "0" as the fill character, against
                        ' 2 in the host layout. For example, "AB" is padded to "AB " before it is
                        ' inflated to width 3.
                        If (MprDiNo IsNot Nothing) Then
                            .MprDiNo = QSSHPNET.InflateString(MprDiNo.PadRight(3), 3, "0", False)
                        Else
                            ' A DiNo of Nothing still goes through the same inflation call, as
                            ' three spaces, so the QDBI DiNo slot is assigned on both paths.
                            .MprDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        ' From here on, every text field follows one rule. A value that is not
                        ' Nothing is space-padded to its width, Nothing becomes that many spaces,
                        ' and both are passed to VBStrToHPStr with the same width. The widths
                        ' repeat the SizeConst values of QDBIStruct, so a layout change has to be
                        ' made in both places.
                        If (MprTbaMask IsNot Nothing) Then
                            .MprTbaMask = QSSHPNET.VBStrToHPStr(MprTbaMask.PadRight(10), 10)
                        Else
                            .MprTbaMask = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If
                        If (MprCutoffDay IsNot Nothing) Then
                            ' For example, a cutoff day of "5" becomes "5 " before conversion, and
                            ' "15" passes unchanged.
                            .MprCutoffDay = QSSHPNET.VBStrToHPStr(MprCutoffDay.PadRight(2), 2)
                        Else
                            .MprCutoffDay = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If (MprLabModel IsNot Nothing) Then
                            ' The lab model is 2 wide, the same as in the host layout.
                            .MprLabModel = QSSHPNET.VBStrToHPStr(MprLabModel.PadRight(2), 2)
                        Else
                            .MprLabModel = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If (MprPayType IsNot Nothing) Then
                            ' A pay type of "AB" is padded to "AB  ", four characters, before
                            ' conversion.
                            .MprPayType = QSSHPNET.VBStrToHPStr(MprPayType.PadRight(4), 4)
                        Else
                            .MprPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If (MprPaySched IsNot Nothing) Then
                            ' The schedule and the profile below are both 6 wide, so "W1" reaches
                            ' the converter as "W1" followed by four spaces.
                            .MprPaySched = QSSHPNET.VBStrToHPStr(MprPaySched.PadRight(6), 6)
                        Else
                            .MprPaySched = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If (MprStaDedProfile IsNot Nothing) Then
                            .MprStaDedProfile = QSSHPNET.VBStrToHPStr(MprStaDedProfile.PadRight(6), 6)
                        Else
                            .MprStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If (MprRetAc IsNot Nothing) Then
                            ' The three retention values take 2, 1 and 1 characters in that order,
                            ' matching the field order of the layout.
                            .MprRetAc = QSSHPNET.VBStrToHPStr(MprRetAc.PadRight(2), 2)
                        Else
                            .MprRetAc = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If (MprRetPc IsNot Nothing) Then
                            ' With a width of 1, PadRight changes only an empty string, which
                            ' becomes a single space. Any other value keeps its length.
                            .MprRetPc = QSSHPNET.VBStrToHPStr(MprRetPc.PadRight(1), 1)
                        Else
                            .MprRetPc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If (MprRetCc IsNot Nothing) Then
                            .MprRetCc = QSSHPNET.VBStrToHPStr(MprRetCc.PadRight(1), 1)
                        Else
                            .MprRetCc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If (MprLoadOption IsNot Nothing) Then
                            .MprLoadOption = QSSHPNET.VBStrToHPStr(MprLoadOption.PadRight(2), 2)
                        Else
                            .MprLoadOption = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' All four slots are indexed, so MprTermSeq must be allocated with at
                        ' least four elements before this runs.
                        If (MprTermSeq(0) IsNot Nothing) Then
                            ' Index 0 goes to slot _1, and so on up to index 3 and slot _4.
                            ' FromString reads them back in the same order.
                            .MprTermSeq_1 = QSSHPNET.VBStrToHPStr(MprTermSeq(0).PadRight(1), 1)
                        Else
                            .MprTermSeq_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If (MprTermSeq(1) IsNot Nothing) Then
                            .MprTermSeq_2 = QSSHPNET.VBStrToHPStr(MprTermSeq(1).PadRight(1), 1)
                        Else
                            .MprTermSeq_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If (MprTermSeq(2) IsNot Nothing) Then
                            .MprTermSeq_3 = QSSHPNET.VBStrToHPStr(MprTermSeq(2).PadRight(1), 1)
                        Else
                            .MprTermSeq_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If (MprTermSeq(3) IsNot Nothing) Then
                            .MprTermSeq_4 = QSSHPNET.VBStrToHPStr(MprTermSeq(3).PadRight(1), 1)
                        Else
                            .MprTermSeq_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If (Rfu IsNot Nothing) Then
                            ' Rfu is written from the record's own value, so reserved text that
                            ' FromString read in is written out again unchanged.
                            .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(14), 14)
                        Else
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(14), 14)
                        End If
                        ' The QDBI audit id is 8 wide, while the host layout gives it only 4.
                        If (MprAuditId IsNot Nothing) Then
                            ' An id of "AB12" is padded to "AB12" followed by four spaces before
                            ' conversion.
                            .MprAuditId = QSSHPNET.VBStrToHPStr(MprAuditId.PadRight(8), 8)
                        Else
                            .MprAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The date and time use unsigned numeric text here, not COMP as in the
                        ' host branch. The two layouts are therefore not interchangeable byte for
                        ' byte.
                        .MprAuditDate = QSSHPNET.VBDateToHPUnsignedNum(MprAuditDate)
                        ' The time is passed with a width of 8 and 0 decimals, which fits the
                        ' 8-byte QDBIStruct slot.
                        .MprAuditTime = QSSHPNET.VarToHPUnsignedNum(MprAuditTime, 8, 0)
                        ' The text is taken only after every field has been set. Reading it
                        ' earlier would return whatever the buffer held from the previous call.
                        ' The result has one character per marshalled byte, 81 for this layout.
                        s = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The original exception is not attached as InnerException. Its message and
                    ' stack trace survive only inside this text. The message box blocks until
                    ' someone dismisses it.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PI_RULES.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    ' Only ApplicationException leaves this method, so a caller cannot catch the
                    ' original exception type.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PI_RULES.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' sHPInt is a separate buffer from sQDBIInt, so building one layout does not
                    ' change the other.
                    With sHPInt
                        ' Here DiNo is plain 2-character text with no inflation, unlike QDBI.
                        If (MprDiNo IsNot Nothing) Then
                            .MprDiNo = QSSHPNET.VBStrToHPStr(MprDiNo.PadRight(2), 2)
                        Else
                            .MprDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If (MprTbaMask IsNot Nothing) Then
                            ' Apart from DiNo and the three audit fields, the widths here are the
                            ' same as in the QDBI branch and follow the HPStruct SizeConst values.
                            .MprTbaMask = QSSHPNET.VBStrToHPStr(MprTbaMask.PadRight(10), 10)
                        Else
                            .MprTbaMask = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If
                        If (MprCutoffDay IsNot Nothing) Then
                            .MprCutoffDay = QSSHPNET.VBStrToHPStr(MprCutoffDay.PadRight(2), 2)
                        Else
                            .MprCutoffDay = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If (MprLabModel IsNot Nothing) Then
                            .MprLabModel = QSSHPNET.VBStrToHPStr(MprLabModel.PadRight(2), 2)
                        Else
                            .MprLabModel = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If (MprPayType IsNot Nothing) Then
                            .MprPayType = QSSHPNET.VBStrToHPStr(MprPayType.PadRight(4), 4)
                        Else
                            .MprPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If (MprPaySched IsNot Nothing) Then
                            .MprPaySched = QSSHPNET.VBStrToHPStr(MprPaySched.PadRight(6), 6)
                        Else
                            .MprPaySched = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If (MprStaDedProfile IsNot Nothing) Then
                            .MprStaDedProfile = QSSHPNET.VBStrToHPStr(MprStaDedProfile.PadRight(6), 6)
                        Else
                            .MprStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If (MprRetAc IsNot Nothing) Then
                            .MprRetAc = QSSHPNET.VBStrToHPStr(MprRetAc.PadRight(2), 2)
                        Else
                            .MprRetAc = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If (MprRetPc IsNot Nothing) Then
                            .MprRetPc = QSSHPNET.VBStrToHPStr(MprRetPc.PadRight(1), 1)
                        Else
                            .MprRetPc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If (MprRetCc IsNot Nothing) Then
                            .MprRetCc = QSSHPNET.VBStrToHPStr(MprRetCc.PadRight(1), 1)
                        Else
                            .MprRetCc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If (MprLoadOption IsNot Nothing) Then
                            ' The load option is 2 wide in both layouts.
                            .MprLoadOption = QSSHPNET.VBStrToHPStr(MprLoadOption.PadRight(2), 2)
                        Else
                            .MprLoadOption = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' These reads also need MprTermSeq to hold at least four elements.
                        If (MprTermSeq(0) IsNot Nothing) Then
                            .MprTermSeq_1 = QSSHPNET.VBStrToHPStr(MprTermSeq(0).PadRight(1), 1)
                        Else
                            .MprTermSeq_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If (MprTermSeq(1) IsNot Nothing) Then
                            .MprTermSeq_2 = QSSHPNET.VBStrToHPStr(MprTermSeq(1).PadRight(1), 1)
                        Else
                            .MprTermSeq_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If (MprTermSeq(2) IsNot Nothing) Then
                            .MprTermSeq_3 = QSSHPNET.VBStrToHPStr(MprTermSeq(2).PadRight(1), 1)
                        Else
                            .MprTermSeq_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If (MprTermSeq(3) IsNot Nothing) Then
                            .MprTermSeq_4 = QSSHPNET.VBStrToHPStr(MprTermSeq(3).PadRight(1), 1)
                        Else
                            .MprTermSeq_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If (Rfu IsNot Nothing) Then
                            ' The 14 reserved characters are copied from the record, as in the
                            ' QDBI branch.
                            .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(14), 14)
                        Else
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(14), 14)
                        End If
                        ' The host audit id is 4 wide, so any characters an id keeps beyond
                        ' position 4 in QDBI have no room here.
                        If (MprAuditId IsNot Nothing) Then
                            .MprAuditId = QSSHPNET.VBStrToHPStr(MprAuditId.PadRight(4), 4)
                        Else
                            .MprAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' The host layout stores both audit values as COMP.
                        .MprAuditDate = QSSHPNET.VBDateToCOMP(MprAuditDate)
                        ' The time keeps the same 8 and 0 arguments as the QDBI branch, but it is
                        ' converted to COMP for a 4-byte HPStruct slot.
                        .MprAuditTime = QSSHPNET.VarToCOMP(MprAuditTime, 8, 0)

                        ' This yields one character per marshalled byte, 68 for this layout.
                        s = sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PI_RULES.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    ' The message names the public AsString, which tells it apart from the
                    ' Internal AsString message of the nested layout structures.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PI_RULES.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If
            ' s is always assigned when this line is reached, because both Catch blocks re-throw.
            AsString = s
        End Function
        ''' <summary>
        ''' Parses str into a new record. The record this is called on is left unchanged. The format
        ''' name is matched the same way as in AsString.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PI_RULES
            ' The Try covers the whole parse, so a failure in either layout or in any field
            ' conversion ends in an ApplicationException.
            Try
                ' retval is filled field by field below. The indexed MprTermSeq assignments need
                ' its array to already hold four elements.
                Dim retval As New M_PI_RULES(Nothing)
                ' The format must match the one used by AsString. A QDBI record read as host is
                ' cut to its first 68 bytes, and every field after DiNo is read one position too
                ' early, because DiNo is 3 wide there.
                If Trim(UCase(DataFormatString)) = "QDBI" Then

                    ' The shared buffer is overwritten by this parse. Every field below is read
                    ' from it before the method returns.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' The 3-character QDBI DiNo is deflated back to the 2 characters the host
                    ' layout uses. This mirrors the inflation in AsString.
                    retval.MprDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.MprDiNo), 2, "0", True)
                    ' Each char array is first turned into a String, because the converters are
                    ' given text.
                    retval.MprTbaMask = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprTbaMask))
                    retval.MprCutoffDay = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprCutoffDay))
                    retval.MprLabModel = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprLabModel))
                    retval.MprPayType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprPayType))
                    retval.MprPaySched = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprPaySched))
                    retval.MprStaDedProfile = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprStaDedProfile))
                    ' The retention values come back in the same 2, 1 and 1 widths they were
                    ' written with.
                    retval.MprRetAc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprRetAc))
                    retval.MprRetPc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprRetPc))
                    retval.MprRetCc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprRetCc))
                    retval.MprLoadOption = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprLoadOption))
                    ' The four single-character slots fill indices 0 to 3, which mirrors the order
                    ' AsString writes them.
                    retval.MprTermSeq(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprTermSeq_1))
                    retval.MprTermSeq(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprTermSeq_2))
                    retval.MprTermSeq(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprTermSeq_3))
                    retval.MprTermSeq(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprTermSeq_4))
                    ' Rfu is read back as well, so a later AsString writes the same reserved text
                    ' again.
                    retval.Rfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rfu))
                    retval.MprAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MprAuditId))
                    ' The date uses the unsigned-number converter, the reverse of the one the QDBI
                    ' branch of AsString uses.
                    retval.MprAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MprAuditDate))
                    ' The time is converted with 0 decimals, matching the 8-digit, 0-decimal form
                    ' it was written with.
                    retval.MprAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MprAuditTime), 0)
                Else
                    ' The host layout reads DiNo as plain text, so no deflation is applied.
                    sHPInt = sHPInt.FromString(str)

                    ' The host width is 2, and AsString writes this DiNo without inflation, so
                    ' reading it back needs no deflation.
                    retval.MprDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprDiNo))
                    retval.MprTbaMask = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprTbaMask))
                    retval.MprCutoffDay = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprCutoffDay))
                    retval.MprLabModel = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprLabModel))
                    retval.MprPayType = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprPayType))
                    retval.MprPaySched = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprPaySched))
                    retval.MprStaDedProfile = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprStaDedProfile))
                    retval.MprRetAc = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprRetAc))
                    retval.MprRetPc = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprRetPc))
                    retval.MprRetCc = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprRetCc))
                    ' The host path reads the same middle fields as the QDBI path, at offsets one
                    ' byte earlier because DiNo is 2 wide.
                    retval.MprLoadOption = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprLoadOption))
                    retval.MprTermSeq(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprTermSeq_1))
                    retval.MprTermSeq(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprTermSeq_2))
                    retval.MprTermSeq(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprTermSeq_3))
                    ' The term slots are read in the same order as on the QDBI path.
                    retval.MprTermSeq(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprTermSeq_4))
                    retval.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                    retval.MprAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.MprAuditId))
                    ' The COMP reads here pair with the COMP writes in the host branch of
                    ' AsString.
                    retval.MprAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.MprAuditDate))
                    ' The 0 is the decimal count that was used when the time was written with 8
                    ' digits and 0 decimals.
                    retval.MprAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.MprAuditTime), 0)
                End If
                ' retval is a new structure, and Me keeps its values. The shared layout buffer,
                ' however, now holds this record's parse.
                Return retval
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PI_RULES.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                ' The message says Public FromString, unlike the Internal FromString of the layout
                ' structures, so the text shows which level failed.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PI_RULES.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' Serialises this record in the requested layout by delegating to AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is not used. The record this is called on is serialised, not the
            ' one passed in.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The parsed structure is returned boxed as IMasterfileRetriever.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' None of Me's instance fields feed the result. To reach the parsed fields, the caller
            ' must cast the returned interface back to M_PI_RULES.
            Return FromString(str, DataFormatString)
        End Function

    End Structure


End Class
