' Builds the flat record text for one CREDIT value in either of two fixed-width layouts, and
' reports the marshaled size of each layout's buffer. A layout key is trimmed and upper-cased:
' "QDBI" selects the sQDBIInt buffer, and every other value, including blank, selects sHPInt.
' AsString copies each member of Me into the chosen buffer, padding strings to fixed widths and
' converting numbers and dates through QSSHPNET helpers, then returns the buffer's own AsString.
' Both buffers are used from the Shared GetSize, so they are shared by all CREDIT values and hold
' whatever the latest AsString call wrote. Any failure shows a message box and is rethrown as
' ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.InteropTELTANOR
Imports LorroZo.TELTANORNetShared

Partial Public Class STRSYS

    Partial Public Structure CREDIT
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Returns the marshaled size of the chosen layout's buffer. The test trims and
        ''' upper-cases before matching "QDBI", as AsString does. So " qdbi" gives the QDBI
        ''' size here and builds a QDBI record in AsString. Nothing gives the default size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' AsString selects its layout with the same key, so the size returned here belongs to
            ' the buffer that AsString fills for that same string.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf boxes the structure and returns its unmanaged size in bytes.
                    ' That size comes from the buffer's declared field layout, not from data in
                    ' it, so it is the same before and after AsString fills the buffer.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    ' The message box blocks until it is dismissed, and then the exception is
                    ' rethrown. The label GetSizeQDBI lets this branch's failure be told apart
                    ' from the default branch's.
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>CREDIT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    ' The new exception carries the original message and stack trace only as text
                    ' in its message; the caught exception object itself is not attached.
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>CREDIT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This branch covers every key other than "QDBI", for example "HP", "MPE" or
                    ' an empty string.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    ' Follows the same show-then-rethrow pattern as the QDBI branch, labelled
                    ' GetSizeMPE for the default layout.
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>CREDIT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>CREDIT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Each branch fills the members of its buffer from Me in a fixed sequence and then reads
        ''' the buffer back as one string. Every assignment must come before that final read, or a
        ''' field would still carry the value left by an earlier call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' Matching is exact after normalising, and Trim only strips the ends. So "QDBI1" or "Q
            ' DBI" falls to Case Else.
            Select Case Trim(UCase(DataFormatString))
                ' The QDBI layout differs from the default one in several ways. RefDiNo is 3
                ' characters via InflateString, RefYrNo is 4 via VBStrToQDBIYear, Acctclass is 50
                ' wide and OprIdAdd is 8. Numbers go through VarToQDBISignedNum and dates through
                ' VBDateToHPUnsignedNum. It sets none of Zero, RefDiNo1, RefWhNo1, RefYrNo1,
                ' IsNo1, DiNo, WhNo, YrNo, SkDiNo, SkWhNo, SkYrNo, SiDist or Rfu.
                Case "QDBI"
                    Try
                        ' With binds the shared sQDBIInt buffer, so each .Member assignment below
                        ' writes into that shared structure, not into Me.
                        With sQDBIInt
                            If Me.RefDiNo IsNot Nothing Then
                                ' RefDiNo is padded to 3 with blanks and then passed to
                                ' InflateString with width 3 and "0"; unlike the other string
                                ' members, it does not go through VBStrToHPStr. For example, "7"
                                ' becomes "7  " before the call.
                                .RefDiNo = QSSHPNET.InflateString(Me.RefDiNo.PadRight(3), 3, "0", False)
                            Else
                                ' A Nothing member is replaced by blanks of the full width, so the
                                ' buffer field still receives a value of the expected length. The
                                ' same pad-or-blank pattern repeats for every string member below.
                                .RefDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.RefWhNo IsNot Nothing Then
                                ' PadRight only lengthens: "5" becomes "5 ". A value already
                                ' longer than 2 is passed at full length, and how it fits is left
                                ' to VBStrToHPStr.
                                .RefWhNo = QSSHPNET.VBStrToHPStr(Me.RefWhNo.PadRight(2), 2)
                            Else
                                .RefWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.RefYrNo IsNot Nothing Then
                                ' After padding to 4, the year goes to VBStrToQDBIYear with "XXXX"
                                ' as its second argument. The default layout instead stores
                                ' RefYrNo as a plain 2-character string.
                                .RefYrNo = QSSHPNET.VBStrToQDBIYear(Me.RefYrNo.PadRight(4), "XXXX")
                            Else
                                .RefYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.IsNo IsNot Nothing Then
                                ' IsNo and SkNo are 6 wide in both layouts, and LineNo and SiteNo
                                ' are 4 wide in both, so these four members produce the same
                                ' widths whichever key is used.
                                .IsNo = QSSHPNET.VBStrToHPStr(Me.IsNo.PadRight(6), 6)
                            Else
                                .IsNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.LineNo IsNot Nothing Then
                                .LineNo = QSSHPNET.VBStrToHPStr(Me.LineNo.PadRight(4), 4)
                            Else
                                .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.SkNo IsNot Nothing Then
                                .SkNo = QSSHPNET.VBStrToHPStr(Me.SkNo.PadRight(6), 6)
                            Else
                                .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.SiteNo IsNot Nothing Then
                                .SiteNo = QSSHPNET.VBStrToHPStr(Me.SiteNo.PadRight(4), 4)
                            Else
                                .SiteNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' OrderAmt is a signed number here, passed with 9 and 2. The default
                            ' layout stores it through VarToHPUnsignedNum with 6 and 0, so the
                            ' same amount is stored differently depending on the layout key.
                            .OrderAmt = QSSHPNET.VarToQDBISignedNum(Me.OrderAmt, 9, 2)
                            ' Convert String to Fixed Length String.
                            If Me.Desc(0) IsNot Nothing Then
                                ' Desc is read at indexes 0, 1 and 2, and each entry fills its own
                                ' 60-wide field. If Desc cannot supply one of those indexes, the
                                ' exception is caught below and rethrown as ApplicationException.
                                .Desc_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Desc(0).PadRight(60), 60)
                            Else
                                .Desc_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.Desc(1) IsNot Nothing Then
                                .Desc_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Desc(1).PadRight(60), 60)
                            Else
                                .Desc_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.Desc(2) IsNot Nothing Then
                                .Desc_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Desc(2).PadRight(60), 60)
                            Else
                                .Desc_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If
                            ' Both layouts pass 7 and 4 for UnitPrice and Surcharge, and 9 and 2
                            ' for RestockFeeAmt; only the converter differs (VarToQDBISignedNum
                            ' here, VarToCOMP3 in the default layout).
                            .UnitPrice = QSSHPNET.VarToQDBISignedNum(Me.UnitPrice, 7, 4)
                            ' Convert String to Fixed Length String.
                            If Me.Acctclass IsNot Nothing Then
                                ' Acctclass is 50 wide in this layout and 40 in the default one. A
                                ' 45-character class therefore fits after padding here but stays
                                ' over width in the default layout.
                                .Acctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Acctclass.PadRight(50), 50)
                            Else
                                .Acctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            .Surcharge = QSSHPNET.VarToQDBISignedNum(Me.Surcharge, 7, 4)
                            ' Convert String to Fixed Length String.
                            If Me.SurchargeFlag IsNot Nothing Then
                                .SurchargeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.SurchargeFlag.PadRight(1), 1)
                            Else
                                .SurchargeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.RestockFeeFlag IsNot Nothing Then
                                .RestockFeeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(
                                   Me.RestockFeeFlag.PadRight(1), 1)
                            Else
                                .RestockFeeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(
                                   Space(1), 1)
                            End If
                            ' The two date members that follow use VBDateToHPUnsignedNum here and
                            ' VBDateToCOMP in the default layout. TimeStamp passes 8 and 0 in both
                            ' layouts, through different converters.
                            .RestockFeeAmt = QSSHPNET.VarToQDBISignedNum(Me.RestockFeeAmt, 9, 2)
                            ' Convert VB Value to Unsigned Number.
                            .DateStamp = QSSHPNET.VBDateToHPUnsignedNum(Me.DateStamp)
                            ' Convert VB Value to Unsigned Number.
                            .DateAdded = QSSHPNET.VBDateToHPUnsignedNum(Me.DateAdded)
                            ' Convert String to Fixed Length String.
                            If Me.OprIdAdd IsNot Nothing Then
                                ' OprIdAdd is 8 wide here but 4 in the default layout. A
                                ' 6-character id is padded to 8 here, but there it stays 6 long
                                ' and is left to VBStrToHPStr.
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(Me.OprIdAdd.PadRight(8), 8)
                            Else
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' Convert VB Value to Unsigned Number.
                            .TimeStamp = QSSHPNET.VarToHPUnsignedNum(Me.TimeStamp, 8, 0)

                            ' Reads the whole filled buffer back through the buffer's own
                            ' AsString. This must stay after every assignment above.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch e As Exception
                        ' Any failure in the QDBI branch, including a converter exception or a
                        ' missing Desc index, is shown and rethrown with the label "public
                        ' AsString". The default branch uses identical text, so the message does
                        ' not say which layout failed.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>CREDIT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>CREDIT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
                ' Every other key arrives here, including "" and keys such as "HP".
                Case Else
                    Try
                        ' With binds the shared sHPInt buffer, which is the one GetSize measures
                        ' for non-QDBI keys.
                        With sHPInt
                            ' Convert String to Fixed Length String.
                            If Me.RefDiNo IsNot Nothing Then
                                ' Here RefDiNo is a plain 2-character field written through
                                ' VBStrToHPStr, not the 3-character InflateString form used for
                                ' QDBI.
                                .RefDiNo = QSSHPNET.VBStrToHPStr(Me.RefDiNo.PadRight(2), 2)
                            Else
                                .RefDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.RefWhNo IsNot Nothing Then
                                .RefWhNo = QSSHPNET.VBStrToHPStr(Me.RefWhNo.PadRight(2), 2)
                            Else
                                .RefWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.RefYrNo IsNot Nothing Then
                                ' RefYrNo is stored as a plain 2-wide string with no year
                                ' conversion; a longer value is not shortened by PadRight.
                                .RefYrNo = QSSHPNET.VBStrToHPStr(Me.RefYrNo.PadRight(2), 2)
                            Else
                                .RefYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.IsNo IsNot Nothing Then
                                .IsNo = QSSHPNET.VBStrToHPStr(Me.IsNo.PadRight(6), 6)
                            Else
                                .IsNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.Zero IsNot Nothing Then
                                ' Zero is 4 wide and exists only in this layout.
                                .Zero = QSSHPNET.VBStrToHPStr(Me.Zero.PadRight(4), 4)
                            Else
                                .Zero = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.RefDiNo1 IsNot Nothing Then
                                ' RefDiNo1, RefWhNo1, RefYrNo1 and IsNo1 exist only in this
                                ' layout. They repeat the widths of RefDiNo, RefWhNo, RefYrNo and
                                ' IsNo: 2, 2, 2 and 6.
                                .RefDiNo1 = QSSHPNET.VBStrToHPStr(Me.RefDiNo1.PadRight(2), 2)
                            Else
                                .RefDiNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.RefWhNo1 IsNot Nothing Then
                                .RefWhNo1 = QSSHPNET.VBStrToHPStr(Me.RefWhNo1.PadRight(2), 2)
                            Else
                                .RefWhNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.RefYrNo1 IsNot Nothing Then
                                .RefYrNo1 = QSSHPNET.VBStrToHPStr(Me.RefYrNo1.PadRight(2), 2)
                            Else
                                .RefYrNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.IsNo1 IsNot Nothing Then
                                .IsNo1 = QSSHPNET.VBStrToHPStr(Me.IsNo1.PadRight(6), 6)
                            Else
                                .IsNo1 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.LineNo IsNot Nothing Then
                                .LineNo = QSSHPNET.VBStrToHPStr(Me.LineNo.PadRight(4), 4)
                            Else
                                .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.DiNo IsNot Nothing Then
                                ' DiNo, WhNo and YrNo, and after them SkDiNo, SkWhNo and SkYrNo,
                                ' are each 2 wide and appear only in this layout.
                                .DiNo = QSSHPNET.VBStrToHPStr(Me.DiNo.PadRight(2), 2)
                            Else
                                .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.WhNo IsNot Nothing Then
                                .WhNo = QSSHPNET.VBStrToHPStr(Me.WhNo.PadRight(2), 2)
                            Else
                                .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.YrNo IsNot Nothing Then
                                .YrNo = QSSHPNET.VBStrToHPStr(Me.YrNo.PadRight(2), 2)
                            Else
                                .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.SkDiNo IsNot Nothing Then
                                .SkDiNo = QSSHPNET.VBStrToHPStr(Me.SkDiNo.PadRight(2), 2)
                            Else
                                .SkDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.SkWhNo IsNot Nothing Then
                                .SkWhNo = QSSHPNET.VBStrToHPStr(Me.SkWhNo.PadRight(2), 2)
                            Else
                                .SkWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.SkYrNo IsNot Nothing Then
                                .SkYrNo = QSSHPNET.VBStrToHPStr(Me.SkYrNo.PadRight(2), 2)
                            Else
                                .SkYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.SkNo IsNot Nothing Then
                                .SkNo = QSSHPNET.VBStrToHPStr(Me.SkNo.PadRight(6), 6)
                            Else
                                .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' SiDist is 2 wide, exists only in this layout, and follows the same
                            ' pad-or-blank pattern as the other string members.
                            If Me.SiDist IsNot Nothing Then
                                .SiDist = QSSHPNET.VBStrToHPStr(Me.SiDist.PadRight(2), 2)
                            Else
                                .SiDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.SiteNo IsNot Nothing Then
                                .SiteNo = QSSHPNET.VBStrToHPStr(Me.SiteNo.PadRight(4), 4)
                            Else
                                .SiteNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Convert VB Value to Unsigned Number.
                            .OrderAmt = QSSHPNET.VarToHPUnsignedNum(Me.OrderAmt, 6, 0)

                            ' Convert String to Fixed Length String.
                            If Me.Desc(0) IsNot Nothing Then
                                ' The Desc entries are 60 wide as in QDBI, so together they supply
                                ' 180 characters of description input in either layout.
                                .Desc_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Desc(0).PadRight(60), 60)
                            Else
                                .Desc_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If

                            ' Convert String to Fixed Length String.
                            If Me.Desc(1) IsNot Nothing Then
                                .Desc_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Desc(1).PadRight(60), 60)
                            Else
                                .Desc_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If

                            ' Convert String to Fixed Length String.
                            If Me.Desc(2) IsNot Nothing Then
                                .Desc_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Desc(2).PadRight(60), 60)
                            Else
                                .Desc_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If

                            ' Convert VB Value to Comp-3.
                            .UnitPrice = QSSHPNET.VarToCOMP3(Me.UnitPrice, 7, 4)
                            ' Convert String to Fixed Length String.
                            If Me.Acctclass IsNot Nothing Then
                                ' Acctclass is 40 wide here, ten fewer than the QDBI width.
                                .Acctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Acctclass.PadRight(40), 40)
                            Else
                                .Acctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If
                            ' Convert VB Value to Comp-3.
                            .Surcharge = QSSHPNET.VarToCOMP3(Me.Surcharge, 7, 4)
                            ' Convert String to Fixed Length String.
                            If Me.SurchargeFlag IsNot Nothing Then
                                .SurchargeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.SurchargeFlag.PadRight(1), 1)
                            Else
                                .SurchargeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Convert String to Fixed Length String.
                            If Me.RestockFeeFlag IsNot Nothing Then
                                .RestockFeeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.RestockFeeFlag.PadRight(1), 1)
                            Else
                                .RestockFeeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Convert VB Value to Comp-3.
                            .RestockFeeAmt = QSSHPNET.VarToCOMP3(Me.RestockFeeAmt, 9, 2)
                            ' Convert VB Value to Soft PC Comp.
                            .DateStamp = QSSHPNET.VBDateToCOMP(Me.DateStamp)
                            ' Convert VB Value to Soft PC Comp.
                            .DateAdded = QSSHPNET.VBDateToCOMP(Me.DateAdded)
                            ' Convert String to Fixed Length String.
                            If Me.OprIdAdd IsNot Nothing Then
                                ' OprIdAdd is 4 wide here, half the QDBI width, so a Nothing id
                                ' becomes four blanks rather than eight.
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(Me.OprIdAdd.PadRight(4), 4)
                            Else
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Convert VB Value to Soft PC Comp.
                            .TimeStamp = QSSHPNET.VarToCOMP(Me.TimeStamp, 8, 0)
                            ' Convert String to Fixed Length String.
                            If Me.Rfu IsNot Nothing Then
                                ' Rfu is a 40-wide field found only in this layout; a Nothing Rfu
                                ' becomes 40 blanks, like any other string member.
                                .Rfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Rfu.PadRight(40), 40)
                            Else
                                .Rfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If

                            ' Reads the sHPInt buffer back the same way as the QDBI branch does,
                            ' and it must remain the last step after all assignments.
                            AsString = sHPInt.AsString
                        End With
                    Catch e As Exception
                        ' Shows and rethrows the same way as the QDBI branch, with identical text.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>CREDIT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>CREDIT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure

End Class
