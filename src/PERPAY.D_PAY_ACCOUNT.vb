' Converts one payroll account record, held in D_PAY_ACCOUNT's fields, into the fixed-width text
' of one of two record layouts chosen by a format name: QDBI, or the HP layout used for every
' other name. AsString can be reached through the IMasterfileRetriever interface. It pads each
' text field to its layout width, passes every field through a conversion helper into a layout
' structure, and returns that structure's own AsString. GetSize reports the marshaled size of the
' same layout structure for the same format name. GetSize is Shared and reads sQDBIInt and sHPInt,
' so those two buffers are Shared and every instance packs into the same pair.
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices
Partial Public Class PERPAY

    Partial Public Structure D_PAY_ACCOUNT
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "  File Attributes  "

#End Region

#Region " GetSize  "

        ''' <summary>
        ''' Returns the unmanaged byte size of the layout buffer for the named format, measured by
        ''' Marshal.SizeOf on sQDBIInt or sHPInt.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and uppercased first, as AsString does with its argument, so
            ' " qdbi " gives the QDBI size here and the QDBI text there.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf boxes the structure and measures the marshaling layout of its
                    ' type, so the result depends on how that structure's fields are declared and
                    ' not on the data in them.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message box appears before the throw and blocks until it is dismissed.
                    ' The caller then gets an ApplicationException whose text carries the original
                    ' message and stack trace; the original exception is not passed as its inner
                    ' exception.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any name other than QDBI, including HP, an empty string, Nothing or a
                    ' misspelling, gets the HP buffer's size.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

#End Region

#Region "    Public subs    "

        ''' <summary>
        ''' Packs record data from the structure before writing it to the file.
        ''' </summary>
        ''' <param name="DataFormatString">Text.HP for files generated on the HP; Text.QDBI for files imported from the PC. </param>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Only the trimmed, uppercased text QDBI selects the QDBI layout. Every other value
            ' falls to Case Else and the HP layout, which matches the choice GetSize makes.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Each text field follows one pattern: Nothing becomes spaces of the
                            ' layout width, and any other value is right-padded with spaces to
                            ' that width before conversion. PadRight never shortens, so a longer
                            ' value reaches the converter at full length. For example, PpaDiSsn
                            ' "A" becomes "A" plus two spaces here, but "A" plus one space in the
                            ' HP branch.
                            If PpaDiSsn IsNot Nothing Then
                                ' Unlike the other text fields, this one goes through
                                ' InflateString with "0" and False rather than VBStrToHPStr, and
                                ' it is three wide here against two in the HP layout.
                                .PpaDiSsn = InflateString(PpaDiSsn.PadRight(3), 3, "0", False).ToCharArray
                            Else
                                .PpaDiSsn = InflateString(Space(3), 3, "0", False).ToCharArray
                            End If
                            ' Numeric fields get no Nothing check; the raw value goes straight to
                            ' the converter with its width. This layout has no counterpart of the
                            ' HP branch's PpaSsn0.
                            .PpaSsn = VarToHPUnsignedNum(PpaSsn, 9, 0).ToCharArray
                            If PpaYrNo IsNot Nothing Then
                                ' The year is padded to four characters and converted by
                                ' VBStrToQDBIYear with "XXXX" as its second argument, while the HP
                                ' layout keeps two characters as plain text.
                                .PpaYrNo = VBStrToQDBIYear(PpaYrNo.PadRight(4), "XXXX").ToCharArray
                            Else
                                .PpaYrNo = VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                            End If
                            .PpaSeqNo = VarToHPUnsignedNum(PpaSeqNo, 2, 0).ToCharArray
                            .PpaAcctSeqNo = VarToHPUnsignedNum(PpaAcctSeqNo, 2, 0).ToCharArray
                            ' The audit date becomes unsigned digits here but goes through
                            ' VBDateToCOMP in the HP branch. The audit time is eight wide with 0
                            ' as the last argument in both layouts.
                            .PpaAuditDate = VBDateToHPUnsignedNum(PpaAuditDate).ToCharArray
                            .PpaAuditTime = VarToHPUnsignedNum(PpaAuditTime, 8, 0).ToCharArray
                            If PpaAuditId IsNot Nothing Then
                                .PpaAuditId = VBStrToHPStr(PpaAuditId.PadRight(8), 8).ToCharArray
                            Else
                                .PpaAuditId = VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If PpaAcctclass IsNot Nothing Then
                                ' PpaAcctclass "PAYROLL" gains 43 trailing spaces to reach 50
                                ' here, and 33 to reach 40 in the HP branch. The audit id above is
                                ' likewise 8 wide here and 4 there.
                                .PpaAcctclass = VBStrToHPStr(PpaAcctclass.PadRight(50), 50).ToCharArray
                            Else
                                .PpaAcctclass = VBStrToHPStr(Space(50), 50).ToCharArray
                            End If
                            ' The four amounts use signed QDBI numbers with the same (5, 2) and
                            ' (9, 2) arguments that the HP branch passes to VarToCOMP3, so both
                            ' layouts receive the same values and arguments through different
                            ' converters.
                            .PpaPercent = VarToQDBISignedNum(PpaPercent, 5, 2).ToCharArray
                            .PpaUnits = VarToQDBISignedNum(PpaUnits, 5, 2).ToCharArray
                            .PpaFtdPaid = VarToQDBISignedNum(PpaFtdPaid, 9, 2).ToCharArray
                            .PpaFtdUnits = VarToQDBISignedNum(PpaFtdUnits, 5, 2).ToCharArray
                            ' The eight one-character flags from PpaActive through PpaSource are
                            ' packed the same way in both layouts: padded or blank-filled to one
                            ' character and passed through VBStrToHPStr.
                            If PpaActive IsNot Nothing Then
                                .PpaActive = VBStrToHPStr(PpaActive.PadRight(1), 1).ToCharArray
                            Else
                                .PpaActive = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaType IsNot Nothing Then
                                .PpaType = VBStrToHPStr(PpaType.PadRight(1), 1).ToCharArray
                            Else
                                .PpaType = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaSui IsNot Nothing Then
                                .PpaSui = VBStrToHPStr(PpaSui.PadRight(1), 1).ToCharArray
                            Else
                                .PpaSui = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaBen IsNot Nothing Then
                                .PpaBen = VBStrToHPStr(PpaBen.PadRight(1), 1).ToCharArray
                            Else
                                .PpaBen = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaFicaGroup IsNot Nothing Then
                                .PpaFicaGroup = VBStrToHPStr(PpaFicaGroup.PadRight(1), 1).ToCharArray
                            Else
                                .PpaFicaGroup = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaAdj IsNot Nothing Then
                                .PpaAdj = VBStrToHPStr(PpaAdj.PadRight(1), 1).ToCharArray
                            Else
                                .PpaAdj = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaTwin IsNot Nothing Then
                                .PpaTwin = VBStrToHPStr(PpaTwin.PadRight(1), 1).ToCharArray
                            Else
                                .PpaTwin = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaSource IsNot Nothing Then
                                .PpaSource = VBStrToHPStr(PpaSource.PadRight(1), 1).ToCharArray
                            Else
                                .PpaSource = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaMf IsNot Nothing Then
                                ' PpaMf is 12 wide in both layouts.
                                .PpaMf = VBStrToHPStr(PpaMf.PadRight(12), 12).ToCharArray
                            Else
                                .PpaMf = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            ' The text comes from the layout structure's own AsString, read back
                            ' in the same call that packed it. The Shared buffer keeps these
                            ' values afterwards until the next call packs over them.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' A failure in any converter in this branch is reported and rethrown the
                        ' same way as in GetSize, so no partial record text is returned.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' The HP layout differs from QDBI in several ways: narrower text fields, an extra
                ' PpaSsn0 digit, a two-character year, and COMP-named converters for the date,
                ' time and amounts.
                Case Else
                    Try
                        With sHPInt
                            If PpaDiSsn IsNot Nothing Then
                                .PpaDiSsn = VBStrToHPStr(PpaDiSsn.PadRight(2), 2).ToCharArray
                            Else
                                .PpaDiSsn = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' PpaSsn0 exists only in this layout, as a one-wide unsigned number
                            ' packed just ahead of the nine-wide PpaSsn.
                            .PpaSsn0 = VarToHPUnsignedNum(PpaSsn0, 1, 0).ToCharArray
                            .PpaSsn = VarToHPUnsignedNum(PpaSsn, 9, 0).ToCharArray
                            If PpaYrNo IsNot Nothing Then
                                .PpaYrNo = VBStrToHPStr(PpaYrNo.PadRight(2), 2).ToCharArray
                            Else
                                .PpaYrNo = VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            .PpaSeqNo = VarToHPUnsignedNum(PpaSeqNo, 2, 0).ToCharArray
                            .PpaAcctSeqNo = VarToHPUnsignedNum(PpaAcctSeqNo, 2, 0).ToCharArray
                            ' VBDateToCOMP's result is assigned directly; every other field in
                            ' both branches goes through ToCharArray.
                            .PpaAuditDate = VBDateToCOMP(PpaAuditDate)
                            ' The time uses VarToCOMP with the same width of 8 and last argument
                            ' of 0 that the QDBI branch passes to VarToHPUnsignedNum.
                            .PpaAuditTime = VarToCOMP(PpaAuditTime, 8, 0).ToCharArray
                            If PpaAuditId IsNot Nothing Then
                                .PpaAuditId = VBStrToHPStr(PpaAuditId.PadRight(4), 4).ToCharArray
                            Else
                                .PpaAuditId = VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            If PpaAcctclass IsNot Nothing Then
                                .PpaAcctclass = VBStrToHPStr(PpaAcctclass.PadRight(40), 40).ToCharArray
                            Else
                                .PpaAcctclass = VBStrToHPStr(Space(40), 40).ToCharArray
                            End If
                            ' The amounts take the same arguments as in the QDBI branch but go
                            ' through VarToCOMP3 instead of VarToQDBISignedNum.
                            .PpaPercent = VarToCOMP3(PpaPercent, 5, 2).ToCharArray
                            .PpaUnits = VarToCOMP3(PpaUnits, 5, 2).ToCharArray
                            .PpaFtdPaid = VarToCOMP3(PpaFtdPaid, 9, 2).ToCharArray
                            .PpaFtdUnits = VarToCOMP3(PpaFtdUnits, 5, 2).ToCharArray
                            If PpaActive IsNot Nothing Then
                                .PpaActive = VBStrToHPStr(PpaActive.PadRight(1), 1).ToCharArray
                            Else
                                .PpaActive = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaType IsNot Nothing Then
                                .PpaType = VBStrToHPStr(PpaType.PadRight(1), 1).ToCharArray
                            Else
                                .PpaType = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaSui IsNot Nothing Then
                                .PpaSui = VBStrToHPStr(PpaSui.PadRight(1), 1).ToCharArray
                            Else
                                .PpaSui = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaBen IsNot Nothing Then
                                .PpaBen = VBStrToHPStr(PpaBen.PadRight(1), 1).ToCharArray
                            Else
                                .PpaBen = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaFicaGroup IsNot Nothing Then
                                .PpaFicaGroup = VBStrToHPStr(PpaFicaGroup.PadRight(1), 1).ToCharArray
                            Else
                                .PpaFicaGroup = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaAdj IsNot Nothing Then
                                .PpaAdj = VBStrToHPStr(PpaAdj.PadRight(1), 1).ToCharArray
                            Else
                                .PpaAdj = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaTwin IsNot Nothing Then
                                .PpaTwin = VBStrToHPStr(PpaTwin.PadRight(1), 1).ToCharArray
                            Else
                                .PpaTwin = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaSource IsNot Nothing Then
                                .PpaSource = VBStrToHPStr(PpaSource.PadRight(1), 1).ToCharArray
                            Else
                                .PpaSource = VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PpaMf IsNot Nothing Then
                                .PpaMf = VBStrToHPStr(PpaMf.PadRight(12), 12).ToCharArray
                            Else
                                .PpaMf = VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            ' As in the QDBI branch, the shared HP buffer is read back before
                            ' returning and holds these values until the next call.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' Errors here are shown and rethrown exactly as in the QDBI branch, with
                        ' the same message text, so the text alone does not tell which layout
                        ' failed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

#End Region

    End Structure

End Class
