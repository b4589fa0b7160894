' Serialises a D_SETTINGS record into one fixed-width string, in one of two layouts picked by a
' format name. The QDBI layout is built in the sQDBIInt member; any other name uses the layout
' built in the sHPInt member. AsString copies each public field into the matching member of the
' chosen target, converting strings to padded fixed-width text and the audit date and time to
' numeric forms, then returns that target's own AsString. Both targets are fields of the
' structure, so each call overwrites what the previous call left there. A failure is shown in a
' message box and then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSNET

Partial Public Class SYSCTL

    Partial Public Structure D_SETTINGS
        Implements TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString, so callers holding only the interface reach
        ''' this method. The argument chooses the record layout, and the result is whatever the
        ''' chosen target's AsString produces after every field has been copied in. Nothing outside
        ''' the two With blocks touches the targets, so the output depends only on the current field
        ''' values and the format name.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim mDataFormat As String

            ' Trimming and upper-casing make the match forgiving: " qdbi " becomes "QDBI" and
            ' selects the first branch. "hp", a Nothing argument, or any other text fails the
            ' comparison and falls through to the Else layout.
            mDataFormat = Trim(UCase(DataFormatString))

            ' The two layouts differ in more than field names. QDBI has no UserId or Se* fields,
            ' gives AuditId 8 characters instead of 4, and converts the audit date and time with
            ' the HPUnsignedNum routines instead of the COMP ones. A field added to D_SETTINGS
            ' must be written in both branches.
            If mDataFormat = "QDBI" Then

                ' This Try covers every conversion in the QDBI branch, so a failure on any single
                ' field sends the whole call to the Catch below and no partial string is returned.
                Try
                    ' The assignments below write straight into the sQDBIInt member. Their order
                    ' does not set the record layout, because each one targets its own named
                    ' member; the layout comes from sQDBIInt.AsString.
                    With sQDBIInt

                        ' Every text field follows the same rule. A non-Nothing value is
                        ' right-padded with spaces to the field width and passed with that width.
                        ' Nothing becomes a run of spaces of the same width. For example,
                        ' KeyUserId "ADMIN" becomes "ADMIN" plus 25 spaces (30 characters), and an
                        ' empty string gives the same 30 spaces as Nothing.
                        If KeyUserId IsNot Nothing Then
                            .KeyUserId = QSSHPNET.VBStrToHPStr(KeyUserId.PadRight(30), 30)
                        Else
                            .KeyUserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        ' KeyAppId is 16 characters wide here and in the other branch. Both
                        ' branches pad each key field to the same width, so keys built from the
                        ' same values match across layouts.
                        If KeyAppId IsNot Nothing Then
                            .KeyAppId = QSSHPNET.VBStrToHPStr(KeyAppId.PadRight(16), 16)
                        Else
                            .KeyAppId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If

                        If KeyModId IsNot Nothing Then
                            .KeyModId = QSSHPNET.VBStrToHPStr(KeyModId.PadRight(32), 32)
                        Else
                            .KeyModId = QSSHPNET.VBStrToHPStr(Space(32), 32)
                        End If

                        If KeySection IsNot Nothing Then
                            .KeySection = QSSHPNET.VBStrToHPStr(KeySection.PadRight(30), 30)
                        Else
                            .KeySection = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        If KeyKey IsNot Nothing Then
                            .KeyKey = QSSHPNET.VBStrToHPStr(KeyKey.PadRight(30), 30)
                        Else
                            .KeyKey = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        ' PadRight only lengthens. A Desc longer than 60 characters reaches
                        ' VBStrToHPStr at its full length, so the width argument is the only bound
                        ' applied to it.
                        If Desc IsNot Nothing Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(60), 60)
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If

                        ' Value is the widest field at 128 characters. A value of 5 characters,
                        ' for instance, arrives as those 5 followed by 123 spaces.
                        If Value IsNot Nothing Then
                            .Value = QSSHPNET.VBStrToHPStr(Value.PadRight(128), 128)
                        Else
                            .Value = QSSHPNET.VBStrToHPStr(Space(128), 128)
                        End If

                        ' AuditId is 8 characters wide in this layout. The Else branch uses 4, so
                        ' the same AuditId can come out with a different width depending on the
                        ' format name.
                        If AuditId IsNot Nothing Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' AuditDate is converted without the Nothing check used for the strings.
                        ' Its conversion and width are left entirely to VBDateToHPUnsignedNum.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        ' AuditTime is converted with the arguments 8 and 0. Because Option Strict
                        ' is off, whatever type AuditTime has is converted implicitly when it is
                        ' passed.
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)

                        ' The twenty flag slots map index 0..19 of MiscFlags20 onto members
                        ' _1.._20, one character each. If MiscFlags20 is Nothing or has fewer than
                        ' 20 elements, the indexing throws and control goes to the Catch.
                        If MiscFlags20(0) IsNot Nothing Then
                            .MiscFlags20_1 = QSSHPNET.VBStrToHPStr(MiscFlags20(0).PadRight(1), 1)
                        Else
                            .MiscFlags20_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(1) IsNot Nothing Then
                            .MiscFlags20_2 = QSSHPNET.VBStrToHPStr(MiscFlags20(1).PadRight(1), 1)
                        Else
                            .MiscFlags20_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(2) IsNot Nothing Then
                            .MiscFlags20_3 = QSSHPNET.VBStrToHPStr(MiscFlags20(2).PadRight(1), 1)
                        Else
                            .MiscFlags20_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(3) IsNot Nothing Then
                            .MiscFlags20_4 = QSSHPNET.VBStrToHPStr(MiscFlags20(3).PadRight(1), 1)
                        Else
                            .MiscFlags20_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(4) IsNot Nothing Then
                            .MiscFlags20_5 = QSSHPNET.VBStrToHPStr(MiscFlags20(4).PadRight(1), 1)
                        Else
                            .MiscFlags20_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(5) IsNot Nothing Then
                            .MiscFlags20_6 = QSSHPNET.VBStrToHPStr(MiscFlags20(5).PadRight(1), 1)
                        Else
                            .MiscFlags20_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(6) IsNot Nothing Then
                            .MiscFlags20_7 = QSSHPNET.VBStrToHPStr(MiscFlags20(6).PadRight(1), 1)
                        Else
                            .MiscFlags20_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(7) IsNot Nothing Then
                            .MiscFlags20_8 = QSSHPNET.VBStrToHPStr(MiscFlags20(7).PadRight(1), 1)
                        Else
                            .MiscFlags20_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(8) IsNot Nothing Then
                            .MiscFlags20_9 = QSSHPNET.VBStrToHPStr(MiscFlags20(8).PadRight(1), 1)
                        Else
                            .MiscFlags20_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(9) IsNot Nothing Then
                            .MiscFlags20_10 = QSSHPNET.VBStrToHPStr(MiscFlags20(9).PadRight(1), 1)
                        Else
                            .MiscFlags20_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(10) IsNot Nothing Then
                            .MiscFlags20_11 = QSSHPNET.VBStrToHPStr(MiscFlags20(10).PadRight(1), 1)
                        Else
                            .MiscFlags20_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(11) IsNot Nothing Then
                            .MiscFlags20_12 = QSSHPNET.VBStrToHPStr(MiscFlags20(11).PadRight(1), 1)
                        Else
                            .MiscFlags20_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(12) IsNot Nothing Then
                            .MiscFlags20_13 = QSSHPNET.VBStrToHPStr(MiscFlags20(12).PadRight(1), 1)
                        Else
                            .MiscFlags20_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(13) IsNot Nothing Then
                            .MiscFlags20_14 = QSSHPNET.VBStrToHPStr(MiscFlags20(13).PadRight(1), 1)
                        Else
                            .MiscFlags20_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(14) IsNot Nothing Then
                            .MiscFlags20_15 = QSSHPNET.VBStrToHPStr(MiscFlags20(14).PadRight(1), 1)
                        Else
                            .MiscFlags20_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(15) IsNot Nothing Then
                            .MiscFlags20_16 = QSSHPNET.VBStrToHPStr(MiscFlags20(15).PadRight(1), 1)
                        Else
                            .MiscFlags20_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(16) IsNot Nothing Then
                            .MiscFlags20_17 = QSSHPNET.VBStrToHPStr(MiscFlags20(16).PadRight(1), 1)
                        Else
                            .MiscFlags20_17 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(17) IsNot Nothing Then
                            .MiscFlags20_18 = QSSHPNET.VBStrToHPStr(MiscFlags20(17).PadRight(1), 1)
                        Else
                            .MiscFlags20_18 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(18) IsNot Nothing Then
                            .MiscFlags20_19 = QSSHPNET.VBStrToHPStr(MiscFlags20(18).PadRight(1), 1)
                        Else
                            .MiscFlags20_19 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' The last slot, index 19, fills MiscFlags20_20. An index added beyond 19
                        ' would need a matching member in both targets.
                        If MiscFlags20(19) IsNot Nothing Then
                            .MiscFlags20_20 = QSSHPNET.VBStrToHPStr(MiscFlags20(19).PadRight(1), 1)
                        Else
                            .MiscFlags20_20 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' CtlParms and CtlParmsRfu are both 80 characters wide in both layouts.
                        ' They use the same pad-or-spaces rule as the other text fields.
                        If CtlParms IsNot Nothing Then
                            .CtlParms = QSSHPNET.VBStrToHPStr(CtlParms.PadRight(80), 80)
                        Else
                            .CtlParms = QSSHPNET.VBStrToHPStr(Space(80), 80)
                        End If

                        If CtlParmsRfu IsNot Nothing Then
                            .CtlParmsRfu = QSSHPNET.VBStrToHPStr(CtlParmsRfu.PadRight(80), 80)
                        Else
                            .CtlParmsRfu = QSSHPNET.VBStrToHPStr(Space(80), 80)
                        End If

                        ' Assigning to the function name sets the implicit return value. It is
                        ' read back by the Return after the If block.
                        AsString = sQDBIInt.AsString

                    End With

                Catch ex As System.Exception
                    ' MsgBox is modal, so the user must dismiss the dialog before the exception
                    ' below is raised. The text joins the class and structure names with the
                    ' original message and stack trace.
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_SETTINGS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' The new exception carries the original message and stack trace only as text
                    ' in its own message, so callers catch ApplicationException rather than the
                    ' original type.
                    Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_SETTINGS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            Else

                Try
                    ' The default layout writes into the sHPInt member instead. Unlike QDBI, it
                    ' begins with five fields that the QDBI record does not carry.
                    With sHPInt

                        ' UserId and the four Se* fields use the same pad-or-spaces rule, with
                        ' widths 30, 30, 16, 32 and 30.
                        If UserId IsNot Nothing Then
                            .UserId = QSSHPNET.VBStrToHPStr(UserId.PadRight(30), 30)
                        Else
                            .UserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        If SeUserId IsNot Nothing Then
                            .SeUserId = QSSHPNET.VBStrToHPStr(SeUserId.PadRight(30), 30)
                        Else
                            .SeUserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        If SeAppId IsNot Nothing Then
                            .SeAppId = QSSHPNET.VBStrToHPStr(SeAppId.PadRight(16), 16)
                        Else
                            .SeAppId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If

                        If SeModId IsNot Nothing Then
                            .SeModId = QSSHPNET.VBStrToHPStr(SeModId.PadRight(32), 32)
                        Else
                            .SeModId = QSSHPNET.VBStrToHPStr(Space(32), 32)
                        End If

                        If SeSection IsNot Nothing Then
                            .SeSection = QSSHPNET.VBStrToHPStr(SeSection.PadRight(30), 30)
                        Else
                            .SeSection = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        ' From here the key fields repeat the QDBI widths: 30, 16, 32, 30 and 30.
                        ' Counting the five leading fields, this layout's text fields total 648
                        ' characters, against 514 for QDBI.
                        If KeyUserId IsNot Nothing Then
                            .KeyUserId = QSSHPNET.VBStrToHPStr(KeyUserId.PadRight(30), 30)
                        Else
                            .KeyUserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        If KeyAppId IsNot Nothing Then
                            .KeyAppId = QSSHPNET.VBStrToHPStr(KeyAppId.PadRight(16), 16)
                        Else
                            .KeyAppId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If

                        If KeyModId IsNot Nothing Then
                            .KeyModId = QSSHPNET.VBStrToHPStr(KeyModId.PadRight(32), 32)
                        Else
                            .KeyModId = QSSHPNET.VBStrToHPStr(Space(32), 32)
                        End If

                        If KeySection IsNot Nothing Then
                            .KeySection = QSSHPNET.VBStrToHPStr(KeySection.PadRight(30), 30)
                        Else
                            .KeySection = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        If KeyKey IsNot Nothing Then
                            .KeyKey = QSSHPNET.VBStrToHPStr(KeyKey.PadRight(30), 30)
                        Else
                            .KeyKey = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        If Desc IsNot Nothing Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(60), 60)
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If

                        If Value IsNot Nothing Then
                            .Value = QSSHPNET.VBStrToHPStr(Value.PadRight(128), 128)
                        Else
                            .Value = QSSHPNET.VBStrToHPStr(Space(128), 128)
                        End If

                        ' Here AuditId is padded to 4 characters. A value such as "JSMITH" stays 6
                        ' characters after PadRight, so only VBStrToHPStr's width argument limits
                        ' it.
                        If AuditId IsNot Nothing Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' This layout stores the audit date through VBDateToCOMP rather than the
                        ' unsigned-number routine used for QDBI.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        ' AuditTime is passed the same 8 and 0 as in the QDBI branch but goes
                        ' through VarToCOMP, so the two layouts can encode an identical time
                        ' differently.
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)


                        'MISC FLAGS
                        If MiscFlags20(0) IsNot Nothing Then
                            ' The flag handling is identical to the QDBI branch: index n of
                            ' MiscFlags20 fills member _(n+1). The same Nothing and short-array
                            ' cases lead to the Catch.
                            .MiscFlags20_1 = QSSHPNET.VBStrToHPStr(MiscFlags20(0).PadRight(1), 1)
                        Else
                            .MiscFlags20_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(1) IsNot Nothing Then
                            .MiscFlags20_2 = QSSHPNET.VBStrToHPStr(MiscFlags20(1).PadRight(1), 1)
                        Else
                            .MiscFlags20_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(2) IsNot Nothing Then
                            .MiscFlags20_3 = QSSHPNET.VBStrToHPStr(MiscFlags20(2).PadRight(1), 1)
                        Else
                            .MiscFlags20_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(3) IsNot Nothing Then
                            .MiscFlags20_4 = QSSHPNET.VBStrToHPStr(MiscFlags20(3).PadRight(1), 1)
                        Else
                            .MiscFlags20_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(4) IsNot Nothing Then
                            .MiscFlags20_5 = QSSHPNET.VBStrToHPStr(MiscFlags20(4).PadRight(1), 1)
                        Else
                            .MiscFlags20_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(5) IsNot Nothing Then
                            .MiscFlags20_6 = QSSHPNET.VBStrToHPStr(MiscFlags20(5).PadRight(1), 1)
                        Else
                            .MiscFlags20_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(6) IsNot Nothing Then
                            .MiscFlags20_7 = QSSHPNET.VBStrToHPStr(MiscFlags20(6).PadRight(1), 1)
                        Else
                            .MiscFlags20_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(7) IsNot Nothing Then
                            .MiscFlags20_8 = QSSHPNET.VBStrToHPStr(MiscFlags20(7).PadRight(1), 1)
                        Else
                            .MiscFlags20_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(8) IsNot Nothing Then
                            .MiscFlags20_9 = QSSHPNET.VBStrToHPStr(MiscFlags20(8).PadRight(1), 1)
                        Else
                            .MiscFlags20_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(9) IsNot Nothing Then
                            .MiscFlags20_10 = QSSHPNET.VBStrToHPStr(MiscFlags20(9).PadRight(1), 1)
                        Else
                            .MiscFlags20_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(10) IsNot Nothing Then
                            .MiscFlags20_11 = QSSHPNET.VBStrToHPStr(MiscFlags20(10).PadRight(1), 1)
                        Else
                            .MiscFlags20_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(11) IsNot Nothing Then
                            .MiscFlags20_12 = QSSHPNET.VBStrToHPStr(MiscFlags20(11).PadRight(1), 1)
                        Else
                            .MiscFlags20_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(12) IsNot Nothing Then
                            .MiscFlags20_13 = QSSHPNET.VBStrToHPStr(MiscFlags20(12).PadRight(1), 1)
                        Else
                            .MiscFlags20_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(13) IsNot Nothing Then
                            .MiscFlags20_14 = QSSHPNET.VBStrToHPStr(MiscFlags20(13).PadRight(1), 1)
                        Else
                            .MiscFlags20_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(14) IsNot Nothing Then
                            .MiscFlags20_15 = QSSHPNET.VBStrToHPStr(MiscFlags20(14).PadRight(1), 1)
                        Else
                            .MiscFlags20_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(15) IsNot Nothing Then
                            .MiscFlags20_16 = QSSHPNET.VBStrToHPStr(MiscFlags20(15).PadRight(1), 1)
                        Else
                            .MiscFlags20_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(16) IsNot Nothing Then
                            .MiscFlags20_17 = QSSHPNET.VBStrToHPStr(MiscFlags20(16).PadRight(1), 1)
                        Else
                            .MiscFlags20_17 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(17) IsNot Nothing Then
                            .MiscFlags20_18 = QSSHPNET.VBStrToHPStr(MiscFlags20(17).PadRight(1), 1)
                        Else
                            .MiscFlags20_18 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(18) IsNot Nothing Then
                            .MiscFlags20_19 = QSSHPNET.VBStrToHPStr(MiscFlags20(18).PadRight(1), 1)
                        Else
                            .MiscFlags20_19 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(19) IsNot Nothing Then
                            .MiscFlags20_20 = QSSHPNET.VBStrToHPStr(MiscFlags20(19).PadRight(1), 1)
                        Else
                            .MiscFlags20_20 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' The control-parameter fields end the record, each 80 characters wide.
                        If CtlParms IsNot Nothing Then
                            .CtlParms = QSSHPNET.VBStrToHPStr(CtlParms.PadRight(80), 80)
                        Else
                            .CtlParms = QSSHPNET.VBStrToHPStr(Space(80), 80)
                        End If

                        If CtlParmsRfu IsNot Nothing Then
                            .CtlParmsRfu = QSSHPNET.VBStrToHPStr(CtlParmsRfu.PadRight(80), 80)
                        Else
                            .CtlParmsRfu = QSSHPNET.VBStrToHPStr(Space(80), 80)
                        End If

                        ' This sets the return value from the default layout's own serialiser.
                        AsString = sHPInt.AsString

                    End With

                Catch ex As System.Exception
                    ' This reports the error the same way as the QDBI branch, so the message text
                    ' alone does not show which layout failed.
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_SETTINGS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_SETTINGS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End If

            ' It returns the value assigned inside the chosen branch. The Catch blocks always
            ' throw, so this line runs only after a successful conversion.
            Return AsString

        End Function


    End Structure 'D_SETTINGS

End Class 'SYSCTL
