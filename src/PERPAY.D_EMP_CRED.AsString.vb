' Turns one D_EMP_CRED record into a single fixed-position text line, in one of two layouts chosen
' by the format name the caller passes. Each public member is copied into a layout structure:
' sQDBIInt for the QDBI layout, or sHPInt for every other name. Text fields are padded to their
' width and passed through VBStrToHPStr, while numbers and dates go through the QSSHPNET numeric
' converters. The layout structure's own AsString then builds the returned string. The two
' branches write nearly the same fields in the same order but differ in a few widths and
' encodings, so a change to one layout usually needs a matching look at the other. Any failure
' during conversion shows a message box and is rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY


    Partial Public Structure D_EMP_CRED
        Implements TELTANORNetBase.IMasterfileRetriever

#Region " Public Function AsString(DataFormatString) "
        'Supports both Hp3000 and QDBI
        ''' <summary>
        ''' Returns fixed-length String representation of this structure
        ''' </summary>
        ''' <param name="DataFormatString">Returns the QDBI layout if "QDBI", else the HP layout</param>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is upper-cased and trimmed before matching, so " qdbi " becomes
            ' "QDBI" and takes the first branch. A blank name, or any other name such as "HP",
            ' falls to Case Else and gets the HP layout, so a misspelt name produces HP output
            ' rather than an error.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' Each branch has its own Try, so a conversion failure in either layout is
                    ' caught and reported the same way.
                    Try
                        ' The With block writes straight into sQDBIInt, and the result is read
                        ' back from it at the end, so any field of sQDBIInt not assigned here
                        ' keeps whatever value it already held.
                        With sQDBIInt
                            ' Every text field follows this pattern. A Nothing value is replaced
                            ' by spaces of the field width, so a record with unset strings still
                            ' gives blank columns instead of failing on PadRight.
                            If Me.EcrdDiSsn IsNot Nothing Then
                                ' In this layout only, EcrdDiSsn is 3 wide and goes through
                                ' InflateString with "0" and False instead of VBStrToHPStr. For
                                ' example, "7" becomes "7" plus two spaces before that call. The
                                ' HP branch stores the same member 2 wide as plain text.
                                .EcrdDiSsn = CType(InflateString(Me.EcrdDiSsn.PadRight(3), 3, "0", False), Char())
                            Else
                                ' For Nothing, three spaces go through the same InflateString
                                ' call, so the empty case takes the same conversion path as a real
                                ' value.
                                .EcrdDiSsn = CType(InflateString(Space(3), 3, "0", False), Char())
                            End If
                            ' EcrdSsn is written as an unsigned number of 9 digits with 0
                            ' decimals. Unlike the HP branch, this layout has no separate
                            ' one-digit EcrdSsn0 field.
                            .EcrdSsn = CType(QSSHPNET.VarToHPUnsignedNum(Me.EcrdSsn, 9, 0), Char())
                            If Me.EcrdSeqNo IsNot Nothing Then
                                ' PadRight only lengthens a string. A sequence number "5" becomes
                                ' "5 " here, but a value longer than 2 is passed on at full
                                ' length, and fitting it to the width is left to VBStrToHPStr.
                                .EcrdSeqNo = CType(QSSHPNET.VBStrToHPStr(Me.EcrdSeqNo.PadRight(2), 2), Char())
                            Else
                                .EcrdSeqNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.EcrdCrCode IsNot Nothing Then
                                ' An EcrdCrCode of "AB" is sent as "AB" followed by six spaces,
                                ' filling the 8 columns. The same width is used in the HP layout.
                                .EcrdCrCode = CType(QSSHPNET.VBStrToHPStr(Me.EcrdCrCode.PadRight(8), 8), Char())
                            Else
                                .EcrdCrCode = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' All four dates here, and the audit date further down, use
                            ' VBDateToHPUnsignedNum in this layout, while the HP branch encodes
                            ' them with VBDateToCOMP. The width comes from the converter, since no
                            ' width is passed here.
                            .EcrdDateBegin = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.EcrdDateBegin), Char())
                            .EcrdDateExpire = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.EcrdDateExpire), Char())
                            .EcrdDateReg = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.EcrdDateReg), Char())
                            .EcrdDateOrig = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.EcrdDateOrig), Char())
                            ' EcrdCertLevel and EcrdCertType are each 2 wide in both layouts.
                            If Me.EcrdCertLevel IsNot Nothing Then
                                .EcrdCertLevel = CType(QSSHPNET.VBStrToHPStr(Me.EcrdCertLevel.PadRight(2), 2), Char())
                            Else
                                .EcrdCertLevel = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.EcrdCertType IsNot Nothing Then
                                .EcrdCertType = CType(QSSHPNET.VBStrToHPStr(Me.EcrdCertType.PadRight(2), 2), Char())
                            Else
                                .EcrdCertType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' EcrdDocument is the widest text field, 20 columns in both layouts.
                            If Me.EcrdDocument IsNot Nothing Then
                                .EcrdDocument = CType(QSSHPNET.VBStrToHPStr(Me.EcrdDocument.PadRight(20), 20), Char())
                            Else
                                .EcrdDocument = CType(QSSHPNET.VBStrToHPStr(Space(20), 20), Char())
                            End If
                            ' The EcrdAuthCode entries are read by index 0 through 11 into the
                            ' numbered fields _1 through _12, so index n lands in field n+1. Each
                            ' entry is checked for Nothing on its own, so a partly filled set
                            ' gives blank columns only for the missing entries. Reading an index
                            ' the member cannot supply throws and ends in the Catch below.
                            If Me.EcrdAuthCode(0) IsNot Nothing Then
                                .EcrdAuthCode_1 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(0).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_1 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(1) IsNot Nothing Then
                                .EcrdAuthCode_2 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(1).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_2 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(2) IsNot Nothing Then
                                .EcrdAuthCode_3 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(2).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_3 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(3) IsNot Nothing Then
                                .EcrdAuthCode_4 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(3).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_4 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(4) IsNot Nothing Then
                                .EcrdAuthCode_5 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(4).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_5 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(5) IsNot Nothing Then
                                .EcrdAuthCode_6 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(5).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_6 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(6) IsNot Nothing Then
                                .EcrdAuthCode_7 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(6).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_7 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(7) IsNot Nothing Then
                                .EcrdAuthCode_8 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(7).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_8 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(8) IsNot Nothing Then
                                .EcrdAuthCode_9 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(8).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_9 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(9) IsNot Nothing Then
                                .EcrdAuthCode_10 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(9).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_10 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(10) IsNot Nothing Then
                                .EcrdAuthCode_11 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(10).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_11 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' Index 11 is the last EcrdAuthCode entry read, so any entries past it
                            ' never reach the record.
                            If Me.EcrdAuthCode(11) IsNot Nothing Then
                                .EcrdAuthCode_12 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(11).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_12 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' EcrdRenewCode uses the same scheme as EcrdAuthCode: indices 0
                            ' through 11 go to fields _1 through _12, each 4 wide and blank for
                            ' Nothing.
                            If Me.EcrdRenewCode(0) IsNot Nothing Then
                                .EcrdRenewCode_1 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(0).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_1 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(1) IsNot Nothing Then
                                .EcrdRenewCode_2 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(1).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_2 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(2) IsNot Nothing Then
                                .EcrdRenewCode_3 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(2).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_3 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(3) IsNot Nothing Then
                                .EcrdRenewCode_4 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(3).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_4 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(4) IsNot Nothing Then
                                .EcrdRenewCode_5 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(4).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_5 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(5) IsNot Nothing Then
                                .EcrdRenewCode_6 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(5).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_6 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(6) IsNot Nothing Then
                                .EcrdRenewCode_7 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(6).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_7 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(7) IsNot Nothing Then
                                .EcrdRenewCode_8 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(7).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_8 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(8) IsNot Nothing Then
                                .EcrdRenewCode_9 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(8).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_9 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(9) IsNot Nothing Then
                                .EcrdRenewCode_10 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(9).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_10 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(10) IsNot Nothing Then
                                .EcrdRenewCode_11 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(10).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_11 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' This is the last renew code entry read, and it fills
                            ' EcrdRenewCode_12.
                            If Me.EcrdRenewCode(11) IsNot Nothing Then
                                .EcrdRenewCode_12 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(11).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_12 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' The three flag fields, EcrdAutoLoadFlag, EcrdRfuFlag1 and
                            ' EcrdRfuFlag2, are each 2 wide in both layouts.
                            If Me.EcrdAutoLoadFlag IsNot Nothing Then
                                .EcrdAutoLoadFlag = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAutoLoadFlag.PadRight(2), 2), Char())
                            Else
                                .EcrdAutoLoadFlag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.EcrdRfuFlag1 IsNot Nothing Then
                                .EcrdRfuFlag1 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRfuFlag1.PadRight(2), 2), Char())
                            Else
                                .EcrdRfuFlag1 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.EcrdRfuFlag2 IsNot Nothing Then
                                .EcrdRfuFlag2 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRfuFlag2.PadRight(2), 2), Char())
                            Else
                                .EcrdRfuFlag2 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' EcrdAuditId is 8 wide here but only 4 wide in the HP branch, one of
                            ' the few width differences between the layouts.
                            If Me.EcrdAuditId IsNot Nothing Then
                                .EcrdAuditId = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuditId.PadRight(8), 8), Char())
                            Else
                                .EcrdAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .EcrdAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.EcrdAuditDate), Char())
                            ' EcrdAuditTime is an unsigned number of 8 digits with no decimals.
                            ' The HP branch passes the same 8 and 0 to VarToCOMP instead.
                            .EcrdAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(Me.EcrdAuditTime, 8, 0), Char())
                            ' The string is built by sQDBIInt.AsString, so the column order and
                            ' total length are set by that structure. Reordering the assignments
                            ' above does not move any columns.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' MsgBox is modal, so the rethrow below runs only after the box has been
                        ' dismissed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_CRED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The caller receives an ApplicationException whose message carries the
                        ' original message and stack trace as text. The original exception is not
                        ' attached as InnerException, so its type can be seen only in that text.
                        ' This report text does not say which layout was being built.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_CRED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every format name other than QDBI, after trimming and upper-casing, builds the
                ' HP layout.
                Case Else
                    Try
                        ' This fills sHPInt the same way the QDBI branch fills sQDBIInt. The two
                        ' are separate structures, so building one layout does not touch the
                        ' other.
                        With sHPInt
                            If Me.EcrdDiSsn IsNot Nothing Then
                                ' Here EcrdDiSsn is plain text 2 wide, so "7" is sent as "7" plus
                                ' one space. The QDBI layout instead makes it 3 wide through
                                ' InflateString.
                                .EcrdDiSsn = CType(QSSHPNET.VBStrToHPStr(Me.EcrdDiSsn.PadRight(2), 2), Char())
                            Else
                                .EcrdDiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' EcrdSsn0 exists only in this layout. It is a single unsigned digit
                            ' with no decimals, written just before the 9-digit EcrdSsn.
                            .EcrdSsn0 = CType(QSSHPNET.VarToHPUnsignedNum(Me.EcrdSsn0, 1, 0), Char())
                            ' The 9-digit, no-decimal EcrdSsn conversion is identical in both
                            ' layouts.
                            .EcrdSsn = CType(QSSHPNET.VarToHPUnsignedNum(Me.EcrdSsn, 9, 0), Char())
                            If Me.EcrdSeqNo IsNot Nothing Then
                                .EcrdSeqNo = CType(QSSHPNET.VBStrToHPStr(Me.EcrdSeqNo.PadRight(2), 2), Char())
                            Else
                                .EcrdSeqNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.EcrdCrCode IsNot Nothing Then
                                .EcrdCrCode = CType(QSSHPNET.VBStrToHPStr(Me.EcrdCrCode.PadRight(8), 8), Char())
                            Else
                                .EcrdCrCode = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' The HP layout encodes dates with VBDateToCOMP instead of
                            ' VBDateToHPUnsignedNum, so a change to date handling has to be made
                            ' in both branches.
                            .EcrdDateBegin = CType(QSSHPNET.VBDateToCOMP(Me.EcrdDateBegin), Char())
                            .EcrdDateExpire = CType(QSSHPNET.VBDateToCOMP(Me.EcrdDateExpire), Char())
                            .EcrdDateReg = CType(QSSHPNET.VBDateToCOMP(Me.EcrdDateReg), Char())
                            .EcrdDateOrig = CType(QSSHPNET.VBDateToCOMP(Me.EcrdDateOrig), Char())
                            If Me.EcrdCertLevel IsNot Nothing Then
                                .EcrdCertLevel = CType(QSSHPNET.VBStrToHPStr(Me.EcrdCertLevel.PadRight(2), 2), Char())
                            Else
                                .EcrdCertLevel = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.EcrdCertType IsNot Nothing Then
                                .EcrdCertType = CType(QSSHPNET.VBStrToHPStr(Me.EcrdCertType.PadRight(2), 2), Char())
                            Else
                                .EcrdCertType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.EcrdDocument IsNot Nothing Then
                                .EcrdDocument = CType(QSSHPNET.VBStrToHPStr(Me.EcrdDocument.PadRight(20), 20), Char())
                            Else
                                .EcrdDocument = CType(QSSHPNET.VBStrToHPStr(Space(20), 20), Char())
                            End If
                            ' Auth codes follow the QDBI mapping exactly: index 0 through 11 goes
                            ' to fields _1 through _12, each 4 wide, with blanks for Nothing.
                            If Me.EcrdAuthCode(0) IsNot Nothing Then
                                .EcrdAuthCode_1 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(0).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_1 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(1) IsNot Nothing Then
                                .EcrdAuthCode_2 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(1).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_2 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(2) IsNot Nothing Then
                                .EcrdAuthCode_3 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(2).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_3 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(3) IsNot Nothing Then
                                .EcrdAuthCode_4 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(3).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_4 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(4) IsNot Nothing Then
                                .EcrdAuthCode_5 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(4).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_5 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(5) IsNot Nothing Then
                                .EcrdAuthCode_6 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(5).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_6 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(6) IsNot Nothing Then
                                .EcrdAuthCode_7 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(6).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_7 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(7) IsNot Nothing Then
                                .EcrdAuthCode_8 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(7).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_8 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(8) IsNot Nothing Then
                                .EcrdAuthCode_9 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(8).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_9 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(9) IsNot Nothing Then
                                .EcrdAuthCode_10 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(9).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_10 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(10) IsNot Nothing Then
                                .EcrdAuthCode_11 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(10).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_11 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdAuthCode(11) IsNot Nothing Then
                                .EcrdAuthCode_12 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuthCode(11).PadRight(4), 4), Char())
                            Else
                                .EcrdAuthCode_12 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' Renew codes likewise map index 0 through 11 to fields _1 through
                            ' _12, each 4 columns wide.
                            If Me.EcrdRenewCode(0) IsNot Nothing Then
                                .EcrdRenewCode_1 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(0).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_1 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(1) IsNot Nothing Then
                                .EcrdRenewCode_2 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(1).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_2 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(2) IsNot Nothing Then
                                .EcrdRenewCode_3 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(2).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_3 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(3) IsNot Nothing Then
                                .EcrdRenewCode_4 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(3).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_4 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(4) IsNot Nothing Then
                                .EcrdRenewCode_5 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(4).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_5 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(5) IsNot Nothing Then
                                .EcrdRenewCode_6 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(5).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_6 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(6) IsNot Nothing Then
                                .EcrdRenewCode_7 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(6).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_7 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(7) IsNot Nothing Then
                                .EcrdRenewCode_8 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(7).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_8 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(8) IsNot Nothing Then
                                .EcrdRenewCode_9 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(8).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_9 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(9) IsNot Nothing Then
                                .EcrdRenewCode_10 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(9).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_10 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(10) IsNot Nothing Then
                                .EcrdRenewCode_11 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(10).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_11 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.EcrdRenewCode(11) IsNot Nothing Then
                                .EcrdRenewCode_12 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRenewCode(11).PadRight(4), 4), Char())
                            Else
                                .EcrdRenewCode_12 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' The flags stay 2 wide, the same as in the QDBI layout.
                            If Me.EcrdAutoLoadFlag IsNot Nothing Then
                                .EcrdAutoLoadFlag = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAutoLoadFlag.PadRight(2), 2), Char())
                            Else
                                .EcrdAutoLoadFlag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.EcrdRfuFlag1 IsNot Nothing Then
                                .EcrdRfuFlag1 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRfuFlag1.PadRight(2), 2), Char())
                            Else
                                .EcrdRfuFlag1 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.EcrdRfuFlag2 IsNot Nothing Then
                                .EcrdRfuFlag2 = CType(QSSHPNET.VBStrToHPStr(Me.EcrdRfuFlag2.PadRight(2), 2), Char())
                            Else
                                .EcrdRfuFlag2 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.EcrdAuditId IsNot Nothing Then
                                ' This layout has only 4 columns. An EcrdAuditId of "USER01" stays
                                ' 6 characters after PadRight(4), because PadRight never shortens,
                                ' and VBStrToHPStr is left to fit it. The QDBI branch would pad
                                ' the same value to 8.
                                .EcrdAuditId = CType(QSSHPNET.VBStrToHPStr(Me.EcrdAuditId.PadRight(4), 4), Char())
                            Else
                                ' For Nothing, four spaces are used, matching this layout's
                                ' narrower audit id width.
                                .EcrdAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' The audit date uses VBDateToCOMP, like the other dates in this
                            ' branch.
                            .EcrdAuditDate = CType(QSSHPNET.VBDateToCOMP(Me.EcrdAuditDate), Char())
                            ' EcrdAuditTime goes through VarToCOMP with 8 digits and no decimals,
                            ' the same digits as the QDBI branch but in the COMP encoding.
                            .EcrdAuditTime = CType(QSSHPNET.VarToCOMP(Me.EcrdAuditTime, 8, 0), Char())
                            ' The result comes from sHPInt.AsString, which sets the column order
                            ' and length of the HP record.
                            AsString = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' This is the same modal report as in the QDBI branch, shown before the
                        ' rethrow.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_CRED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' Both branches rethrow as ApplicationException with identical text, so
                        ' callers catch one exception type whichever layout was requested.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_CRED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
#End Region

    End Structure
End Class
