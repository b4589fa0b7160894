' Converts an M_SYS_CONTROL record into a fixed-width record string in one of two layouts, chosen
' by the caller's format name. The record's own values (RecType, AuditId, AuditDate, AuditTime,
' the 20 MiscFlags20 entries and the control parameter text) are padded to fixed widths and
' converted by QSSHPNET helpers. The results are stored in either the sQDBIInt or the sHPInt inner
' structure, and that structure's own AsString produces the returned text. The two layouts differ
' in the AuditId width, in how the date and time are encoded, and in whether the second
' 80-character block comes from CtlParms2 or CtlParmsRfu. Any failure while filling a layout is
' shown in a message box and then rethrown as an ApplicationException.
#Region " Option Statements "
Option Explicit On
Option Strict On

#End Region ' Option Statements"
#Region " Imports "
Imports LorroZo.TELTANORNetBase
#End Region ' Imports


#Region " Namespace LorroZo.Databases "
#Region " Class SYSCTL "
Partial Public Class SYSCTL


    Partial Public Structure M_SYS_CONTROL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " Declarations "

#End Region ' Declarations

#Region " As String "


        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString by filling one of the two inner layout
        ''' structures from this record's values and returning that layout's string form. Null text
        ''' values never reach PadRight, because each is replaced by spaces of the field's width, so
        ''' a record with unset strings still serializes as blanks. Each call overwrites every field
        ''' of the chosen inner structure, so earlier calls leave no stale values in the output.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Assigned only inside the Try blocks; if anything fails there, the Catch rethrows, so
            ' the Return below is reached only after a layout has produced a string.
            Dim RetStr As String

            ' Upper-casing and trimming make the match case-insensitive and tolerant of
            ' surrounding blanks, so " qdbi " selects the QDBI layout; every other value, blank
            ' included, falls to Case Else.
            Select Case Trim(UCase(DataFormatString))

                ' QDBI layout: unsigned-number encoding for the audit date and time, an
                ' 8-character AuditId, and CtlParms2 as the second 80-character block.
                Case "QDBI" 'format is desired by QDBI

                    Try
                        ' Each field assigned below belongs to the sQDBIInt structure held on this
                        ' record, and its AsString reads these values at the end of the block.
                        With sQDBIInt

                            ' Pattern used for every text field: pad a non-null value on the right
                            ' to the field width, then convert it at that width. For example, "AB"
                            ' becomes "AB  " for this 4-wide field. PadRight only lengthens, so a
                            ' value longer than the width reaches the converter unshortened.
                            If RecType IsNot Nothing Then
                                .RecType = CType(QSSHPNET.VBStrToHPStr(RecType.PadRight(4), 4), Char())
                            Else
                                ' A null RecType would throw on PadRight, so it is replaced by
                                ' four spaces and the field is written blank.
                                .RecType = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If AuditId IsNot Nothing Then
                                ' AuditId is 8 wide in this layout but only 4 wide in the platform
                                ' layout below, so the same value can be cut differently in the
                                ' two outputs.
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                            Else
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' The date is encoded as an HP unsigned number here, whereas the
                            ' platform layout uses the COMP conversion for the same value.
                            .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                            ' AuditTime goes through the general variant converter with the
                            ' arguments 8 and 0; the platform layout passes the same arguments to
                            ' its COMP converter.
                            .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                            ' The 20 flags are read from MiscFlags20 indexes 0 through 19 and
                            ' stored as MiscFlags20_1 through MiscFlags20_20, each one character
                            ' wide. A null entry becomes a single space. If the array itself is
                            ' null or has fewer than 20 elements, the indexing throws, and the
                            ' Catch below reports it.
                            If MiscFlags20(0) IsNot Nothing Then
                                .MiscFlags20_1 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(0).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_1 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(1) IsNot Nothing Then
                                .MiscFlags20_2 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(1).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_2 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(2) IsNot Nothing Then
                                .MiscFlags20_3 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(2).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_3 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Each flag is handled independently, so a null entry in the middle of
                            ' the array blanks only that one position.
                            If MiscFlags20(3) IsNot Nothing Then
                                .MiscFlags20_4 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(3).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_4 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(4) IsNot Nothing Then
                                .MiscFlags20_5 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(4).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_5 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(5) IsNot Nothing Then
                                .MiscFlags20_6 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(5).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_6 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(6) IsNot Nothing Then
                                .MiscFlags20_7 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(6).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_7 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(7) IsNot Nothing Then
                                .MiscFlags20_8 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(7).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_8 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(8) IsNot Nothing Then
                                .MiscFlags20_9 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(8).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_9 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(9) IsNot Nothing Then
                                .MiscFlags20_10 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(9).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_10 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(10) IsNot Nothing Then
                                .MiscFlags20_11 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(10).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_11 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(11) IsNot Nothing Then
                                .MiscFlags20_12 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(11).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_12 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Index 12 feeds MiscFlags20_13; the field suffix is always one more
                            ' than the array index.
                            If MiscFlags20(12) IsNot Nothing Then
                                .MiscFlags20_13 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(12).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_13 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(13) IsNot Nothing Then
                                .MiscFlags20_14 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(13).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_14 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(14) IsNot Nothing Then
                                .MiscFlags20_15 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(14).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_15 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(15) IsNot Nothing Then
                                .MiscFlags20_16 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(15).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_16 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(16) IsNot Nothing Then
                                .MiscFlags20_17 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(16).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_17 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(17) IsNot Nothing Then
                                .MiscFlags20_18 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(17).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_18 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(18) IsNot Nothing Then
                                .MiscFlags20_19 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(18).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_19 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Last flag: index 19 feeds MiscFlags20_20, so the array must hold at
                            ' least 20 entries for this step to succeed.
                            If MiscFlags20(19) IsNot Nothing Then
                                .MiscFlags20_20 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(19).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_20 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' CtlParms occupies 80 characters; shorter text is right-padded with
                            ' spaces, and null text becomes 80 spaces.
                            If CtlParms IsNot Nothing Then
                                .CtlParms = CType(QSSHPNET.VBStrToHPStr(CtlParms.PadRight(80), 80), Char())
                            Else
                                .CtlParms = CType(QSSHPNET.VBStrToHPStr(Space(80), 80), Char())
                            End If
                            ' Only the QDBI layout carries CtlParms2; the platform layout writes
                            ' CtlParmsRfu in the matching 80-character slot.
                            If CtlParms2 IsNot Nothing Then
                                .CtlParms2 = CType(QSSHPNET.VBStrToHPStr(CtlParms2.PadRight(80), 80), Char())
                            Else
                                .CtlParms2 = CType(QSSHPNET.VBStrToHPStr(Space(80), 80), Char())
                            End If

                            ' The inner structure's AsString builds the returned text from the
                            ' character arrays assigned above.
                            RetStr = sQDBIInt.AsString

                        End With

                    Catch ex As Exception
                        ' Shows the failure, with the original message and stack trace, in a
                        ' blocking message box before the exception continues upward.
                        MsgBox("Error in public AsString.  " & _
                        "Class>SYSCTL and structure>M_SYS_CONTROL.  " & _
                        "message>" & ex.Message.ToString & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                        ' Rethrows as an ApplicationException whose text carries the original
                        ' message and stack trace; the original exception is not passed along as
                        ' an inner exception.
                        Throw New System.ApplicationException( _
                        "Error in public AsString.  " & _
                        "Class>SYSCTL and structure>M_SYS_CONTROL.  " & _
                        "message>" & ex.Message.ToString & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)

                    End Try

                ' Platform layout: COMP encoding for the date and time, a 4-character AuditId, and
                ' CtlParmsRfu as the second 80-character block.
                Case Else ' format is platform specific 

                    Try


                        ' Fields here go into the separate sHPInt structure, so filling this
                        ' layout leaves sQDBIInt untouched.
                        With sHPInt

                            If RecType IsNot Nothing Then
                                ' Same pad-then-convert rule as the QDBI layout: 4 characters, or
                                ' four spaces when RecType is null.
                                .RecType = CType(QSSHPNET.VBStrToHPStr(RecType.PadRight(4), 4), Char())
                            Else
                                .RecType = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If AuditId IsNot Nothing Then
                                ' Here AuditId is padded and converted at 4 characters instead of
                                ' 8. For example, "AB" becomes "AB  ", while "ABCDEFGH" reaches
                                ' the converter unshortened.
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                            Else
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' The date uses the COMP conversion rather than the unsigned-number
                            ' conversion used by the QDBI layout.
                            .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                            ' The time uses the COMP converter with the same 8 and 0 arguments
                            ' that the QDBI branch passes to its converter.
                            .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                            ' The flag mapping matches the QDBI layout: index n of MiscFlags20
                            ' goes to MiscFlags20_(n+1), one character each, with a space for a
                            ' null entry.
                            If MiscFlags20(0) IsNot Nothing Then
                                .MiscFlags20_1 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(0).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_1 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(1) IsNot Nothing Then
                                .MiscFlags20_2 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(1).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_2 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(2) IsNot Nothing Then
                                .MiscFlags20_3 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(2).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_3 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(3) IsNot Nothing Then
                                .MiscFlags20_4 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(3).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_4 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(4) IsNot Nothing Then
                                .MiscFlags20_5 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(4).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_5 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(5) IsNot Nothing Then
                                .MiscFlags20_6 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(5).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_6 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(6) IsNot Nothing Then
                                .MiscFlags20_7 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(6).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_7 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(7) IsNot Nothing Then
                                .MiscFlags20_8 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(7).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_8 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(8) IsNot Nothing Then
                                .MiscFlags20_9 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(8).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_9 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(9) IsNot Nothing Then
                                .MiscFlags20_10 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(9).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_10 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Index 10 feeds MiscFlags20_11; a missing or short array makes these
                            ' lines throw into the Catch below.
                            If MiscFlags20(10) IsNot Nothing Then
                                .MiscFlags20_11 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(10).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_11 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(11) IsNot Nothing Then
                                .MiscFlags20_12 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(11).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_12 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(12) IsNot Nothing Then
                                .MiscFlags20_13 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(12).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_13 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(13) IsNot Nothing Then
                                .MiscFlags20_14 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(13).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_14 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(14) IsNot Nothing Then
                                .MiscFlags20_15 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(14).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_15 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(15) IsNot Nothing Then
                                .MiscFlags20_16 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(15).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_16 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(16) IsNot Nothing Then
                                .MiscFlags20_17 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(16).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_17 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(17) IsNot Nothing Then
                                .MiscFlags20_18 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(17).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_18 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If MiscFlags20(18) IsNot Nothing Then
                                .MiscFlags20_19 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(18).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_19 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Last flag of this layout, read from index 19.
                            If MiscFlags20(19) IsNot Nothing Then
                                .MiscFlags20_20 = CType(QSSHPNET.VBStrToHPStr(MiscFlags20(19).PadRight(1), 1), Char())
                            Else
                                .MiscFlags20_20 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' CtlParms is written identically in both layouts, at 80 characters.
                            If CtlParms IsNot Nothing Then
                                .CtlParms = CType(QSSHPNET.VBStrToHPStr(CtlParms.PadRight(80), 80), Char())
                            Else
                                .CtlParms = CType(QSSHPNET.VBStrToHPStr(Space(80), 80), Char())
                            End If
                            ' CtlParmsRfu takes the second 80-character slot that CtlParms2 fills
                            ' in the QDBI layout. A null value becomes 80 spaces.
                            If CtlParmsRfu IsNot Nothing Then
                                .CtlParmsRfu = CType(QSSHPNET.VBStrToHPStr(CtlParmsRfu.PadRight(80), 80), Char())
                            Else
                                .CtlParmsRfu = CType(QSSHPNET.VBStrToHPStr(Space(80), 80), Char())
                            End If

                            ' The platform structure's AsString turns the character arrays
                            ' assigned above into the returned text.
                            RetStr = sHPInt.AsString

                        End With

                    Catch ex As Exception
                        ' Same reporting as the QDBI branch: the failure is shown to the user
                        ' first.
                        MsgBox("Error in public AsString.  " & _
                        "Class>SYSCTL and structure>M_SYS_CONTROL.  " & _
                        "message>" & ex.Message.ToString & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                        ' The text is wrapped in an ApplicationException with the same wording as
                        ' the QDBI branch, so callers cannot tell from the message which layout
                        ' failed.
                        Throw New System.ApplicationException( _
                        "Error in public AsString.  " & _
                        "Class>SYSCTL and structure>M_SYS_CONTROL.  " & _
                        "message>" & ex.Message.ToString & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)

                    End Try

            End Select

            ' Returns whichever layout string was built; a failure in either branch has already
            ' rethrown before this point.
            Return RetStr

        End Function
#End Region ' As String

    End Structure


End Class ' SYSCTL

#End Region ' Class SYSCTL
#End Region ' Namespace LorroZo.Databases
