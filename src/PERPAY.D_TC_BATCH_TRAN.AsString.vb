' Serializes this payroll batch-transaction structure into one fixed-width record string, in one
' of two layouts chosen by the format argument. "QDBI" fills the sQDBIInt buffer, and any other
' value fills the sHPInt buffer, which has extra SSN and year groups and different widths for
' several fields. Each field goes through a QSSHPNET helper with its width and decimals. A null
' string field is replaced by spaces of the field's width before conversion. The filled buffer's
' own AsString produces the result, and any exception is shown in a message box and then rethrown.
Option Strict Off
Option Explicit On

Imports System
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
#Region "Structures"

   Partial Public Structure D_TC_BATCH_TRAN
        Implements TELTANORNetBase.IMasterfileRetriever
                                                           '       PIC S9(005)V9(02)

        Public Function AsString(ByVal DataFormatString As String) As String _
                      Implements IMasterfileRetriever.AsString
           ' The format is upper-cased and trimmed before matching, so " qdbi " selects the QDBI
           ' layout. Any other value, including an empty string, falls to Case Else.
           Select Case Trim(UCase(DataFormatString))
              Case "QDBI"
                 Try
                    With sQDBIInt
                       If DtcDiSsn IsNot Nothing Then
                          ' In the QDBI layout this field is three characters and goes through
                          ' InflateString with a "0" fill, unlike the plain two-character copy in
                          ' the other layout. PadRight only lengthens short values, so a value
                          ' longer than three characters reaches the helper uncut.
                          .DtcDiSsn = QSSHPNET.InflateString(DtcDiSsn.PadRight(3), 3, "0", False)
                       Else
                          ' A null field becomes three spaces and takes the same inflate path as a
                          ' supplied value.
                          .DtcDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                       End If
                       ' Numeric fields get no null check here and go straight to the helper, in
                       ' this case with 9 digits and 0 decimals.
                       .DtcSsn = QSSHPNET.VarToHPUnsignedNum(DtcSsn, 9, 0)
                       If DtcRefYear IsNot Nothing Then
                          ' The year is four characters and is converted with the "XXXX" mask by
                          ' the year helper. The other layout stores only two characters as a
                          ' plain string.
                          .DtcRefYear = QSSHPNET.VBStrToQDBIYear(DtcRefYear.PadRight(4), "XXXX")
                       Else
                          .DtcRefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                       End If
                       If DtcNo IsNot Nothing Then
                          .DtcNo = QSSHPNET.VBStrToHPStr(DtcNo.PadRight(4), 4)
                       Else
                          .DtcNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                       End If
                       If DtcSite IsNot Nothing Then
                          .DtcSite = QSSHPNET.VBStrToHPStr(DtcSite.PadRight(4), 4)
                       Else
                          .DtcSite = QSSHPNET.VBStrToHPStr(Space(4), 4)
                       End If
                       .DtcFormNo = QSSHPNET.VarToHPUnsignedNum(DtcFormNo, 6, 0)
                       If DtcFormSeqNo IsNot Nothing Then
                          .DtcFormSeqNo = QSSHPNET.VBStrToHPStr(DtcFormSeqNo.PadRight(4), 4)
                       Else
                          .DtcFormSeqNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                       End If
                       If DtcPppSeqNo IsNot Nothing Then
                          .DtcPppSeqNo = QSSHPNET.VBStrToHPStr(DtcPppSeqNo.PadRight(2), 2)
                       Else
                          .DtcPppSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                       End If
                       If DtcPpaSeqNo IsNot Nothing Then
                          .DtcPpaSeqNo = QSSHPNET.VBStrToHPStr(DtcPpaSeqNo.PadRight(2), 2)
                       Else
                          .DtcPpaSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                       End If
                       If DtcAcctclass IsNot Nothing Then
                          ' The account class is 50 characters in this layout but 40 in the other
                          ' one, so the two records differ in length.
                          .DtcAcctclass = QSSHPNET.VBStrToHPStr(DtcAcctclass.PadRight(50), 50)
                       Else
                          .DtcAcctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
                       End If
                       If DtcPayType IsNot Nothing Then
                          .DtcPayType = QSSHPNET.VBStrToHPStr(DtcPayType.PadRight(4), 4)
                       Else
                          .DtcPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                       End If
                       If DtcStaDedProfile IsNot Nothing Then
                          .DtcStaDedProfile = QSSHPNET.VBStrToHPStr(DtcStaDedProfile.PadRight(6), 6)
                       Else
                          .DtcStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
                       End If
                       ' The 5, 2 pair matches the PIC S9(005)V9(02) picture noted on the
                       ' structure: five integer digits and two decimals, so 12345.67 is the
                       ' widest value that fits.
                       .DtcPppRate = QSSHPNET.VarToQDBISignedNum(DtcPppRate, 5, 2)
                       ' DtcHoursWkd is read at indexes 0 to 4 into five numbered slots. An array
                       ' with fewer than five elements throws, and the exception ends up in the
                       ' Catch below.
                       .DtcHoursWkd_1 = QSSHPNET.VarToQDBISignedNum(DtcHoursWkd(0), 5, 2)
                       .DtcHoursWkd_2 = QSSHPNET.VarToQDBISignedNum(DtcHoursWkd(1), 5, 2)
                       .DtcHoursWkd_3 = QSSHPNET.VarToQDBISignedNum(DtcHoursWkd(2), 5, 2)
                       .DtcHoursWkd_4 = QSSHPNET.VarToQDBISignedNum(DtcHoursWkd(3), 5, 2)
                       .DtcHoursWkd_5 = QSSHPNET.VarToQDBISignedNum(DtcHoursWkd(4), 5, 2)
                       ' Dates take no width argument; the date helper decides the encoding.
                       .DtcPostedDate = QSSHPNET.VBDateToHPUnsignedNum(DtcPostedDate)
                       .DtcAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DtcAuditDate)
                       .DtcAuditTime = QSSHPNET.VarToHPUnsignedNum(DtcAuditTime, 8, 0)
                       If DtcAuditId IsNot Nothing Then
                          ' The audit id is eight characters here but only four in the other
                          ' layout.
                          .DtcAuditId = QSSHPNET.VBStrToHPStr(DtcAuditId.PadRight(8), 8)
                       Else
                          .DtcAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                       End If
                       ' Returning inside the With block gives back the text of the fully filled
                       ' QDBI buffer, so every field above must be assigned before this line.
                       Return sQDBIInt.AsString
                    End With
                 Catch ex As System.Exception
                    ' The message box shows the class, the structure, the message and the stack
                    ' trace, and it must be dismissed before the exception is rethrown.
                    MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_TC_BATCH_TRAN" & _
                           ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new ApplicationException carries only the text of the original error,
                    ' not the error itself as an inner exception, so callers cannot catch by the
                    ' original exception type.
                    Throw New System.ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_TC_BATCH_TRAN" & _
                           ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                 End Try
           ' Every format other than "QDBI" builds the sHPInt record.
           Case Else
              Try
                 With sHPInt
                    If DtcDiSsn IsNot Nothing Then
                       ' Here the field is a plain two-character string rather than the
                       ' three-character inflated value of the QDBI layout.
                       .DtcDiSsn = QSSHPNET.VBStrToHPStr(DtcDiSsn.PadRight(2), 2)
                    Else
                       .DtcDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    ' This layout stores the SSN as a group: a two-character prefix, a one-digit
                    ' number and a nine-digit number. The same group is repeated with the "2"
                    ' suffix below.
                    .DtcSsn0 = QSSHPNET.VarToHPUnsignedNum(DtcSsn0, 1, 0)
                    .DtcSsn = QSSHPNET.VarToHPUnsignedNum(DtcSsn, 9, 0)
                    If DtcDiSsn2 IsNot Nothing Then
                       .DtcDiSsn2 = QSSHPNET.VBStrToHPStr(DtcDiSsn2.PadRight(2), 2)
                    Else
                       .DtcDiSsn2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    .DtcSsn02 = QSSHPNET.VarToHPUnsignedNum(DtcSsn02, 1, 0)
                    .DtcSsn2 = QSSHPNET.VarToHPUnsignedNum(DtcSsn2, 9, 0)
                    If DtcRefYear IsNot Nothing Then
                       ' The reference year is kept as two plain characters with no year
                       ' conversion.
                       .DtcRefYear = QSSHPNET.VBStrToHPStr(DtcRefYear.PadRight(2), 2)
                    Else
                       .DtcRefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If DtcNo IsNot Nothing Then
                       .DtcNo = QSSHPNET.VBStrToHPStr(DtcNo.PadRight(4), 4)
                    Else
                       .DtcNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If DtcSite IsNot Nothing Then
                       .DtcSite = QSSHPNET.VBStrToHPStr(DtcSite.PadRight(4), 4)
                    Else
                       .DtcSite = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    ' DtcDiSsn3 and DtcRefYear3 exist only in this layout and are written between
                    ' the site and the form number.
                    If DtcDiSsn3 IsNot Nothing Then
                       .DtcDiSsn3 = QSSHPNET.VBStrToHPStr(DtcDiSsn3.PadRight(2), 2)
                    Else
                       .DtcDiSsn3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If DtcRefYear3 IsNot Nothing Then
                       .DtcRefYear3 = QSSHPNET.VBStrToHPStr(DtcRefYear3.PadRight(2), 2)
                    Else
                       .DtcRefYear3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    .DtcFormNo = QSSHPNET.VarToHPUnsignedNum(DtcFormNo, 6, 0)
                    If DtcFormSeqNo IsNot Nothing Then
                       .DtcFormSeqNo = QSSHPNET.VBStrToHPStr(DtcFormSeqNo.PadRight(4), 4)
                    Else
                       .DtcFormSeqNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If DtcPppSeqNo IsNot Nothing Then
                       .DtcPppSeqNo = QSSHPNET.VBStrToHPStr(DtcPppSeqNo.PadRight(2), 2)
                    Else
                       .DtcPppSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If DtcPpaSeqNo IsNot Nothing Then
                       .DtcPpaSeqNo = QSSHPNET.VBStrToHPStr(DtcPpaSeqNo.PadRight(2), 2)
                    Else
                       .DtcPpaSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If DtcAcctclass IsNot Nothing Then
                       .DtcAcctclass = QSSHPNET.VBStrToHPStr(DtcAcctclass.PadRight(40), 40)
                    Else
                       .DtcAcctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                    End If
                    If DtcPayType IsNot Nothing Then
                       .DtcPayType = QSSHPNET.VBStrToHPStr(DtcPayType.PadRight(4), 4)
                    Else
                       .DtcPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If DtcStaDedProfile IsNot Nothing Then
                       .DtcStaDedProfile = QSSHPNET.VBStrToHPStr(DtcStaDedProfile.PadRight(6), 6)
                    Else
                       .DtcStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
                    End If
                    ' The same 5, 2 amounts are encoded with VarToCOMP3 here instead of
                    ' VarToQDBISignedNum, so the bytes differ from the QDBI record even for equal
                    ' values.
                    .DtcPppRate = QSSHPNET.VarToCOMP3(DtcPppRate, 5, 2)
                    .DtcHoursWkd_1 = QSSHPNET.VarToCOMP3(DtcHoursWkd(0), 5, 2)
                    .DtcHoursWkd_2 = QSSHPNET.VarToCOMP3(DtcHoursWkd(1), 5, 2)
                    .DtcHoursWkd_3 = QSSHPNET.VarToCOMP3(DtcHoursWkd(2), 5, 2)
                    .DtcHoursWkd_4 = QSSHPNET.VarToCOMP3(DtcHoursWkd(3), 5, 2)
                    .DtcHoursWkd_5 = QSSHPNET.VarToCOMP3(DtcHoursWkd(4), 5, 2)
                    ' Dates and the eight-digit audit time use the COMP helpers here instead of
                    ' the HP unsigned-number helpers used by the QDBI layout.
                    .DtcPostedDate = QSSHPNET.VBDateToCOMP(DtcPostedDate)
                    .DtcAuditDate = QSSHPNET.VBDateToCOMP(DtcAuditDate)
                    .DtcAuditTime = QSSHPNET.VarToCOMP(DtcAuditTime, 8, 0)
                    If DtcAuditId IsNot Nothing Then
                       ' The audit id is truncated to four characters in this layout.
                       .DtcAuditId = QSSHPNET.VBStrToHPStr(DtcAuditId.PadRight(4), 4)
                    Else
                       .DtcAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    ' Returns the text of the filled HP buffer.
                    Return sHPInt.AsString()
                 End With
              Catch ex As System.Exception
                 ' Error handling is the same as in the QDBI branch: a message box, then an
                 ' ApplicationException built from the same text.
                 MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_TC_BATCH_TRAN" & _
                        ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                 Throw New System.ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_TC_BATCH_TRAN" & _
                        ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
              End Try
           End Select
        End Function

    End Structure

#End Region 'Structures

End Class
