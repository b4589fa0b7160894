' Converts one invoice record between its field values and two fixed-width text layouts, chosen by
' a format string: "QDBI" picks one layout and any other value picks the HP/COMP layout. AsString
' pads and encodes each field into the structure's sQDBIInt or sHPInt buffer, then returns that
' buffer's text. FromString parses text into the same buffer and copies the decoded fields into a
' new CS_AR_INVOICE. Both calls overwrite the buffer on the instance they run on, so that buffer
' keeps the last layout used. ObjectToString and StringToObject expose these two methods through
' IMasterfileRetriever.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices


Partial Public Class GLDSYS

    Partial Public Structure CS_AR_INVOICE
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds the record text for the chosen layout. A string field that is Nothing is replaced
        ''' by spaces of the field width; otherwise it is padded on the right to at least that width
        ''' before the encoder gets it. Dates, the amount and the audit time go through numeric
        ''' encoders instead. Some widths differ between the layouts, so the same record does not
        ''' give the same text in both.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Matching ignores case and surrounding blanks, so " qdbi " selects this branch. Every
            ' other value, including a misspelling, falls to the HP/COMP branch and raises no
            ' error.
            If (Trim(UCase(DataFormatString)) = "QDBI") Then
                'qdbi string
                Try
                    ' The buffer is a member of this instance, so after the call it still holds
                    ' the last encoded record.
                    With sQDBIInt
                        If Not CsiRefDist Is Nothing Then
                            ' CsiRefDist is padded to 3 and passed to InflateString with width 3
                            ' and fill "0". FromString reverses it with DeflateString to width 2,
                            ' so a value read back is two characters wide.
                            .CsiRefDist = QSSHPNET.InflateString(CsiRefDist.PadRight(3), 3, "0", False)
                        Else
                            ' When the field is Nothing, three spaces are inflated instead, so the
                            ' slot is still filled to its width.
                            .CsiRefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If Not CsiRefYear Is Nothing Then
                            ' The year goes through the QDBI year encoder with a four-character
                            ' pattern, and FromString decodes it with a two-character pattern. The
                            ' HP branch stores CsiRefYear as plain 2-character text instead.
                            .CsiRefYear = VBStrToQDBIYear(CsiRefYear.PadRight(4), "XXXX")
                        Else
                            .CsiRefYear = VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If Not CsiNo Is Nothing Then
                            .CsiNo = VBStrToHPStr(CsiNo.PadRight(6), 6)
                        Else
                            .CsiNo = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not CsiSeqNo Is Nothing Then
                            .CsiSeqNo = VBStrToHPStr(CsiSeqNo.PadRight(2), 2)
                        Else
                            .CsiSeqNo = VBStrToHPStr(Space(2), 2)
                        End If
                        ' Dates get no Nothing check: CsiDate is passed as is, and
                        ' HPUnsignedNumToVBDate in FromString is the matching decoder.
                        .CsiDate = VBDateToHPUnsignedNum(CsiDate)
                        If Not CsiCustPo Is Nothing Then
                            .CsiCustPo = VBStrToHPStr(CsiCustPo.PadRight(20), 20)
                        Else
                            .CsiCustPo = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not CsiCustNo Is Nothing Then
                            .CsiCustNo = VBStrToHPStr(CsiCustNo.PadRight(6), 6)
                        Else
                            .CsiCustNo = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not CsiCustName Is Nothing Then
                            .CsiCustName = VBStrToHPStr(CsiCustName.PadRight(40), 40)
                        Else
                            .CsiCustName = VBStrToHPStr(Space(40), 40)
                        End If
                        If Not CsiAcctclass Is Nothing Then
                            ' Width 50 here against 40 in the HP branch, so the same value is
                            ' padded to different lengths in the two layouts.
                            .CsiAcctclass = VBStrToHPStr(CsiAcctclass.PadRight(50), 50)
                        Else
                            .CsiAcctclass = VBStrToHPStr(Space(50), 50)
                        End If
                        ' The amount is encoded with 13 and 2 as its size arguments. FromString
                        ' decodes it with only the 2, while the HP branch passes 13 and 2 in both
                        ' directions.
                        .CsiAmount = VarToQDBISignedNum(CsiAmount, 13, 2)
                        If Not CsiGlAcctclass Is Nothing Then
                            .CsiGlAcctclass = VBStrToHPStr(CsiGlAcctclass.PadRight(50), 50)
                        Else
                            .CsiGlAcctclass = VBStrToHPStr(Space(50), 50)
                        End If
                        ' A one-character flag such as CsiCurrYrFlag becomes a single space when
                        ' Nothing, so an unset flag and an explicit blank encode the same way.
                        If Not CsiCurrYrFlag Is Nothing Then
                            .CsiCurrYrFlag = VBStrToHPStr(CsiCurrYrFlag.PadRight(1), 1)
                        Else
                            .CsiCurrYrFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not CsiPostType Is Nothing Then
                            .CsiPostType = VBStrToHPStr(CsiPostType.PadRight(1), 1)
                        Else
                            .CsiPostType = VBStrToHPStr(Space(1), 1)
                        End If
                        .CsiAuditDate = VBDateToHPUnsignedNum(CsiAuditDate)
                        If Not CsiAuditId Is Nothing Then
                            ' CsiAuditId is 8 wide in this layout and 4 wide in the HP layout.
                            .CsiAuditId = VBStrToHPStr(CsiAuditId.PadRight(8), 8)
                        Else
                            .CsiAuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        ' The audit time uses 0 as its scale argument, matching the 0 that
                        ' FromString passes when decoding it.
                        .CsiAuditTime = VarToHPUnsignedNum(CsiAuditTime, 8, 0)
                        If Not CsiMapFlag Is Nothing Then
                            .CsiMapFlag = VBStrToHPStr(CsiMapFlag.PadRight(1), 1)
                        Else
                            .CsiMapFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not CsiAvail Is Nothing Then
                            .CsiAvail = VBStrToHPStr(CsiAvail.PadRight(1), 1)
                        Else
                            .CsiAvail = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not CsiMapAcctclass Is Nothing Then
                            .CsiMapAcctclass = VBStrToHPStr(CsiMapAcctclass.PadRight(50), 50)
                        Else
                            .CsiMapAcctclass = VBStrToHPStr(Space(50), 50)
                        End If

                        ' Returns the buffer's own text rendering from inside the With block.
                        ' CsiDiNo, CsiYrNo and CsiRfu have no slot in this layout, so they are not
                        ' written here.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' Shows the error in a message box before rethrowing, so an interactive run
                    ' waits until the box is closed. The new ApplicationException carries only the
                    ' message and stack trace as text; the original exception is not attached as
                    ' InnerException.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                'hp/comp3 string
                Try
                    ' HP/COMP branch: this layout also holds CsiDiNo, CsiYrNo and CsiRfu, so these
                    ' fields are written here as well.
                    With sHPInt
                        If Not CsiRefDist Is Nothing Then
                            .CsiRefDist = VBStrToHPStr(CsiRefDist.PadRight(2), 2)
                        Else
                            .CsiRefDist = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not CsiRefYear Is Nothing Then
                            .CsiRefYear = VBStrToHPStr(CsiRefYear.PadRight(2), 2)
                        Else
                            .CsiRefYear = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not CsiNo Is Nothing Then
                            .CsiNo = VBStrToHPStr(CsiNo.PadRight(6), 6)
                        Else
                            .CsiNo = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not CsiDiNo Is Nothing Then
                            .CsiDiNo = VBStrToHPStr(CsiDiNo.PadRight(2), 2)
                        Else
                            .CsiDiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not CsiYrNo Is Nothing Then
                            .CsiYrNo = VBStrToHPStr(CsiYrNo.PadRight(2), 2)
                        Else
                            .CsiYrNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not CsiSeqNo Is Nothing Then
                            .CsiSeqNo = VBStrToHPStr(CsiSeqNo.PadRight(2), 2)
                        Else
                            .CsiSeqNo = VBStrToHPStr(Space(2), 2)
                        End If
                        ' Both dates are stored with the COMP encoder and the amount with COMP3,
                        ' instead of the unsigned and signed number encoders used for QDBI.
                        .CsiDate = VBDateToCOMP(CsiDate)
                        If Not CsiCustPo Is Nothing Then
                            .CsiCustPo = VBStrToHPStr(CsiCustPo.PadRight(20), 20)
                        Else
                            .CsiCustPo = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not CsiCustNo Is Nothing Then
                            .CsiCustNo = VBStrToHPStr(CsiCustNo.PadRight(6), 6)
                        Else
                            .CsiCustNo = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not CsiCustName Is Nothing Then
                            .CsiCustName = VBStrToHPStr(CsiCustName.PadRight(40), 40)
                        Else
                            .CsiCustName = VBStrToHPStr(Space(40), 40)
                        End If
                        If Not CsiAcctclass Is Nothing Then
                            .CsiAcctclass = VBStrToHPStr(CsiAcctclass.PadRight(40), 40)
                        Else
                            .CsiAcctclass = VBStrToHPStr(Space(40), 40)
                        End If
                        .CsiAmount = VarToCOMP3(CsiAmount, 13, 2)
                        If Not CsiGlAcctclass Is Nothing Then
                            .CsiGlAcctclass = VBStrToHPStr(CsiGlAcctclass.PadRight(40), 40)
                        Else
                            .CsiGlAcctclass = VBStrToHPStr(Space(40), 40)
                        End If
                        If Not CsiCurrYrFlag Is Nothing Then
                            .CsiCurrYrFlag = VBStrToHPStr(CsiCurrYrFlag.PadRight(1), 1)
                        Else
                            .CsiCurrYrFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not CsiPostType Is Nothing Then
                            .CsiPostType = VBStrToHPStr(CsiPostType.PadRight(1), 1)
                        Else
                            .CsiPostType = VBStrToHPStr(Space(1), 1)
                        End If
                        .CsiAuditDate = VBDateToCOMP(CsiAuditDate)
                        If Not CsiAuditId Is Nothing Then
                            .CsiAuditId = VBStrToHPStr(CsiAuditId.PadRight(4), 4)
                        Else
                            .CsiAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        ' The audit time uses the same 8 and 0 arguments as the QDBI branch, but
                        ' with the COMP encoder.
                        .CsiAuditTime = VarToCOMP(CsiAuditTime, 8, 0)
                        If Not CsiMapFlag Is Nothing Then
                            .CsiMapFlag = VBStrToHPStr(CsiMapFlag.PadRight(1), 1)
                        Else
                            .CsiMapFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not CsiAvail Is Nothing Then
                            .CsiAvail = VBStrToHPStr(CsiAvail.PadRight(1), 1)
                        Else
                            .CsiAvail = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not CsiMapAcctclass Is Nothing Then
                            .CsiMapAcctclass = VBStrToHPStr(CsiMapAcctclass.PadRight(40), 40)
                        Else
                            .CsiMapAcctclass = VBStrToHPStr(Space(40), 40)
                        End If
                        ' CsiRfu is the last slot, 50 characters wide, and is filled with spaces
                        ' when Nothing, like the other text fields.
                        If Not CsiRfu Is Nothing Then
                            .CsiRfu = VBStrToHPStr(CsiRfu.PadRight(50), 50)
                        Else
                            .CsiRfu = VBStrToHPStr(Space(50), 50)
                        End If
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' Same report-then-wrap handling as the QDBI branch, so callers see an
                    ' ApplicationException whichever layout failed.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Parses str in the layout chosen by DataFormatString and returns a new structure holding
        ''' the decoded values. The instance it is called on changes too, because its sQDBIInt or
        ''' sHPInt buffer is replaced by the parsed layout. Format matching works the same way as in
        ''' AsString.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As CS_AR_INVOICE
            'Accepts a string to be parsed into the structure elements of this class
            Try
                ' Starts from a fresh value built with Nothing, so any field a branch does not set
                ' keeps what that constructor gives it. For QDBI input this applies to CsiRfu.
                Dim s As New CS_AR_INVOICE(Nothing)
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    'qdbi
                    sQDBIInt = sQDBIInt.FromString(str)
                    With s
                        'qdbi string
                        .CsiRefDist = QSSHPNET.DeflateString(New String(sQDBIInt.CsiRefDist), 2, "0", True)
                        .CsiRefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.CsiRefYear), "XX")
                        .CsiNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsiNo))
                        ' QDBI has no slots of its own for CsiDiNo and CsiYrNo, so they are
                        ' decoded from the CsiRefDist and CsiRefYear slots. After a QDBI read,
                        ' CsiDiNo equals CsiRefDist and CsiYrNo equals CsiRefYear, and a later HP
                        ' AsString writes these copies.
                        .CsiDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.CsiRefDist), 2, "0", True)
                        .CsiYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.CsiRefYear), "XX")
                        .CsiSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsiSeqNo))
                        .CsiDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.CsiDate))
                        .CsiCustPo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsiCustPo))
                        .CsiCustNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsiCustNo))
                        .CsiCustName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsiCustName))
                        .CsiAcctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsiAcctclass))
                        ' Only the 2 is passed when the amount is decoded, matching the 2 used
                        ' when it was encoded.
                        .CsiAmount = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CsiAmount), 2)
                        .CsiGlAcctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsiGlAcctclass))
                        .CsiCurrYrFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsiCurrYrFlag))
                        .CsiPostType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsiPostType))
                        .CsiAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.CsiAuditDate))
                        .CsiAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsiAuditId))
                        .CsiAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.CsiAuditTime), 0)
                        .CsiMapFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsiMapFlag))
                        .CsiAvail = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsiAvail))
                        .CsiMapAcctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsiMapAcctclass))

                    End With
                Else
                    ' Replaces this instance's HP buffer with the parsed layout before its fields
                    ' are read.
                    sHPInt = sHPInt.FromString(str)
                    With s
                        .CsiRefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiRefDist))
                        .CsiRefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiRefYear))
                        .CsiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiNo))
                        .CsiDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiDiNo))
                        .CsiYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiYrNo))
                        .CsiSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiSeqNo))
                        .CsiDate = QSSHPNET.COMPToVBDate(New String(sHPInt.CsiDate))
                        .CsiCustPo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiCustPo))
                        .CsiCustNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiCustNo))
                        .CsiCustName = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiCustName))
                        .CsiAcctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiAcctclass))
                        ' The amount is decoded with the same 13 and 2 that AsString uses to
                        ' encode it.
                        .CsiAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.CsiAmount), 13, 2)
                        .CsiGlAcctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiGlAcctclass))
                        .CsiCurrYrFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiCurrYrFlag))
                        .CsiPostType = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiPostType))
                        .CsiAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.CsiAuditDate))
                        .CsiAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiAuditId))
                        .CsiAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.CsiAuditTime), 0)
                        .CsiMapFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiMapFlag))
                        .CsiAvail = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiAvail))
                        .CsiMapAcctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiMapAcctclass))
                        .CsiRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsiRfu))
                    End With
                End If
                ' Returns the new structure. A caller who wants the values in place must assign
                ' the result, since only the buffers on Me are updated.
                Return s
            Catch ex As Exception
                ' Same message-box-then-wrap handling as AsString, so any parse failure reaches
                ' the caller as an ApplicationException.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function


        ''' <summary>
        ''' The obj argument is ignored; the text always comes from this instance's own fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed structure boxed as IMasterfileRetriever. As with FromString, this
        ''' instance's layout buffer is overwritten in the process.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure

End Class
