' Serializes a D_MODULE value into one fixed-width record string, in one of two layouts chosen by
' the format argument. Each branch copies every field into a record (sQDBIInt for "QDBI", sHPInt
' otherwise), then returns that record's own AsString. Text fields are right-padded to a fixed
' width, and Nothing becomes all spaces. Dates, times and counts go through numeric converters
' that differ by layout. Any failure shows a message box and is then rethrown as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class SYSCTL

    Partial Public Structure D_MODULE : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString, so callers reach this through the interface.
        ''' It only reads the structure's own fields and writes into the chosen record before
        ''' serializing it.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Only the last statement of whichever branch runs assigns retval. A failure in either
            ' branch throws before the Return, so a half-filled value is never returned.
            Dim retval As String

            ' The match ignores case and surrounding spaces, so " qdbi " and "QDBI" both select
            ' the QDBI layout.
            Select Case Trim(UCase(DataFormatString))
                ' QDBI layout: it has no AppId field, uses an 8-character AuditId, and its dates
                ' and numbers go through the HPUnsignedNum converters.
                Case "QDBI"
                    Try
                        ' The With block writes straight into sQDBIInt, the same record whose
                        ' AsString is read at the end of this branch.
                        With sQDBIInt
                            'InnerRecord merger.  Please note you can use .innerrecordvariable, but not InnerRecord.innervariable.

                            If MiAppId IsNot Nothing Then : .MiAppId = VBStrToHPStr(MiAppId.PadRight(16), 16) : Else : .MiAppId = VBStrToHPStr(Space(16), 16) : End If
                            ' PadRight only lengthens a string. For example, "ABC" padded to 16
                            ' becomes "ABC" plus 13 spaces. A value longer than 16 reaches
                            ' VBStrToHPStr at full length, so any cutting to the width is left to
                            ' that helper.
                            If MiModId IsNot Nothing Then : .MiModId = VBStrToHPStr(MiModId.PadRight(16), 16) : Else : .MiModId = VBStrToHPStr(Space(16), 16) : End If
                            ' AuditId is 8 characters wide here but only 4 in the other layout.
                            ' Changing either width changes the record's byte positions.
                            If AuditId IsNot Nothing Then : .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8) : Else : .AuditId = VBStrToHPStr(Space(8), 8) : End If
                            ' AuditDate and LastRunDate are Date values and use the date
                            ' converter. The time fields and RunCount use VarToHPUnsignedNum with
                            ' the same 8 and 0 arguments.
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                            If Desc IsNot Nothing Then : .Desc = VBStrToHPStr(Desc.PadRight(60), 60) : Else : .Desc = VBStrToHPStr(Space(60), 60) : End If
                            If Abbr IsNot Nothing Then : .Abbr = VBStrToHPStr(Abbr.PadRight(8), 8) : Else : .Abbr = VBStrToHPStr(Space(8), 8) : End If
                            If Kind IsNot Nothing Then : .Kind = VBStrToHPStr(Kind.PadRight(8), 8) : Else : .Kind = VBStrToHPStr(Space(8), 8) : End If
                            ' Target and Command are the widest text fields, at 128 characters
                            ' each. Missing values still fill the full width with spaces, so later
                            ' fields keep their positions.
                            If Target IsNot Nothing Then : .Target = VBStrToHPStr(Target.PadRight(128), 128) : Else : .Target = VBStrToHPStr(Space(128), 128) : End If
                            If Command IsNot Nothing Then : .Command = VBStrToHPStr(Command.PadRight(128), 128) : Else : .Command = VBStrToHPStr(Space(128), 128) : End If
                            If Caption IsNot Nothing Then : .Caption = VBStrToHPStr(Caption.PadRight(60), 60) : Else : .Caption = VBStrToHPStr(Space(60), 60) : End If
                            If PictureFile IsNot Nothing Then : .PictureFile = VBStrToHPStr(PictureFile.PadRight(80), 80) : Else : .PictureFile = VBStrToHPStr(Space(80), 80) : End If
                            If ServerId IsNot Nothing Then : .ServerId = VBStrToHPStr(ServerId.PadRight(30), 30) : Else : .ServerId = VBStrToHPStr(Space(30), 30) : End If
                            If Port IsNot Nothing Then : .Port = VBStrToHPStr(Port.PadRight(6), 6) : Else : .Port = VBStrToHPStr(Space(6), 6) : End If
                            If AppServerId IsNot Nothing Then : .AppServerId = VBStrToHPStr(AppServerId.PadRight(30), 30) : Else : .AppServerId = VBStrToHPStr(Space(30), 30) : End If
                            If BaseModId IsNot Nothing Then : .BaseModId = VBStrToHPStr(BaseModId.PadRight(20), 20) : Else : .BaseModId = VBStrToHPStr(Space(20), 20) : End If
                            If ModOption IsNot Nothing Then : .ModOption = VBStrToHPStr(ModOption.PadRight(60), 60) : Else : .ModOption = VBStrToHPStr(Space(60), 60) : End If
                            ' The single-character flags are padded to width 1. An empty string
                            ' and Nothing both end up as one space.
                            If EnabledFlag IsNot Nothing Then : .EnabledFlag = VBStrToHPStr(EnabledFlag.PadRight(1), 1) : Else : .EnabledFlag = VBStrToHPStr(Space(1), 1) : End If
                            If AccessFlag IsNot Nothing Then : .AccessFlag = VBStrToHPStr(AccessFlag.PadRight(1), 1) : Else : .AccessFlag = VBStrToHPStr(Space(1), 1) : End If
                            If LaunchType IsNot Nothing Then : .LaunchType = VBStrToHPStr(LaunchType.PadRight(1), 1) : Else : .LaunchType = VBStrToHPStr(Space(1), 1) : End If
                            If MaxRunning IsNot Nothing Then : .MaxRunning = VBStrToHPStr(MaxRunning.PadRight(1), 1) : Else : .MaxRunning = VBStrToHPStr(Space(1), 1) : End If
                            If MiscRfu IsNot Nothing Then : .MiscRfu = VBStrToHPStr(MiscRfu.PadRight(16), 16) : Else : .MiscRfu = VBStrToHPStr(Space(16), 16) : End If
                            If Rfu50 IsNot Nothing Then : .Rfu50 = VBStrToHPStr(Rfu50.PadRight(50), 50) : Else : .Rfu50 = VBStrToHPStr(Space(50), 50) : End If
                            .RunCount = VarToHPUnsignedNum(RunCount, 8, 0)
                            .LastRunDate = VBDateToHPUnsignedNum(LastRunDate)
                            .LastRunTime = VarToHPUnsignedNum(LastRunTime, 8, 0)
                            ' DowFlag entries 0 through 7 map to DowFlag_1 through DowFlag_8. If
                            ' DowFlag is Nothing or has fewer than eight entries, indexing it
                            ' throws, and the Catch below reports that.
                            If DowFlag(0) IsNot Nothing Then : .DowFlag_1 = VBStrToHPStr(DowFlag(0).PadRight(1), 1) : Else : .DowFlag_1 = VBStrToHPStr(Space(1), 1) : End If
                            If DowFlag(1) IsNot Nothing Then : .DowFlag_2 = VBStrToHPStr(DowFlag(1).PadRight(1), 1) : Else : .DowFlag_2 = VBStrToHPStr(Space(1), 1) : End If
                            If DowFlag(2) IsNot Nothing Then : .DowFlag_3 = VBStrToHPStr(DowFlag(2).PadRight(1), 1) : Else : .DowFlag_3 = VBStrToHPStr(Space(1), 1) : End If
                            If DowFlag(3) IsNot Nothing Then : .DowFlag_4 = VBStrToHPStr(DowFlag(3).PadRight(1), 1) : Else : .DowFlag_4 = VBStrToHPStr(Space(1), 1) : End If
                            If DowFlag(4) IsNot Nothing Then : .DowFlag_5 = VBStrToHPStr(DowFlag(4).PadRight(1), 1) : Else : .DowFlag_5 = VBStrToHPStr(Space(1), 1) : End If
                            If DowFlag(5) IsNot Nothing Then : .DowFlag_6 = VBStrToHPStr(DowFlag(5).PadRight(1), 1) : Else : .DowFlag_6 = VBStrToHPStr(Space(1), 1) : End If
                            If DowFlag(6) IsNot Nothing Then : .DowFlag_7 = VBStrToHPStr(DowFlag(6).PadRight(1), 1) : Else : .DowFlag_7 = VBStrToHPStr(Space(1), 1) : End If
                            If DowFlag(7) IsNot Nothing Then : .DowFlag_8 = VBStrToHPStr(DowFlag(7).PadRight(1), 1) : Else : .DowFlag_8 = VBStrToHPStr(Space(1), 1) : End If
                            ' StartTime and EndTime use the same numeric converter and arguments
                            ' as AuditTime and LastRunTime in this layout.
                            .StartTime = VarToHPUnsignedNum(StartTime, 8, 0)
                            .EndTime = VarToHPUnsignedNum(EndTime, 8, 0)

                            ' This must stay the last step, after every field has been copied.
                            ' Serializing earlier would leave stale values from a previous call in
                            ' the unset fields.
                            retval = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' MsgBox blocks until the user dismisses it, and only then does the
                        ' rethrow happen. The new exception carries the original message and stack
                        ' trace as text only, not as an inner exception.
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_MODULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_MODULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                ' Any format other than QDBI, including an empty or unknown string, falls through
                ' to the sHPInt layout.
                Case Else
                    Try
                        ' The With block targets sHPInt, whose fields include AppId, which the
                        ' QDBI record does not have.
                        With sHPInt
                            'InnerRecord merger.  Please note you can use .innerrecordvariable, but not InnerRecord.innervariable.

                            If MiAppId IsNot Nothing Then : .MiAppId = VBStrToHPStr(MiAppId.PadRight(16), 16) : Else : .MiAppId = VBStrToHPStr(Space(16), 16) : End If
                            If MiModId IsNot Nothing Then : .MiModId = VBStrToHPStr(MiModId.PadRight(16), 16) : Else : .MiModId = VBStrToHPStr(Space(16), 16) : End If
                            ' AppId is written only in this layout. In the QDBI branch, the AppId
                            ' value is ignored.
                            If AppId IsNot Nothing Then : .AppId = VBStrToHPStr(AppId.PadRight(16), 16) : Else : .AppId = VBStrToHPStr(Space(16), 16) : End If
                            ' This layout's AuditId is 4 characters. A longer value is not cut by
                            ' PadRight; it is passed whole to VBStrToHPStr with width 4.
                            If AuditId IsNot Nothing Then : .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4) : Else : .AuditId = VBStrToHPStr(Space(4), 4) : End If
                            ' In this layout, dates and numbers use the COMP converters
                            ' (VBDateToCOMP and VarToCOMP) instead of the HPUnsignedNum ones.
                            .AuditDate = VBDateToCOMP(AuditDate)
                            .AuditTime = VarToCOMP(AuditTime, 8, 0)
                            If Desc IsNot Nothing Then : .Desc = VBStrToHPStr(Desc.PadRight(60), 60) : Else : .Desc = VBStrToHPStr(Space(60), 60) : End If
                            If Abbr IsNot Nothing Then : .Abbr = VBStrToHPStr(Abbr.PadRight(8), 8) : Else : .Abbr = VBStrToHPStr(Space(8), 8) : End If
                            If Kind IsNot Nothing Then : .Kind = VBStrToHPStr(Kind.PadRight(8), 8) : Else : .Kind = VBStrToHPStr(Space(8), 8) : End If
                            If Target IsNot Nothing Then : .Target = VBStrToHPStr(Target.PadRight(128), 128) : Else : .Target = VBStrToHPStr(Space(128), 128) : End If
                            If Command IsNot Nothing Then : .Command = VBStrToHPStr(Command.PadRight(128), 128) : Else : .Command = VBStrToHPStr(Space(128), 128) : End If
                            If Caption IsNot Nothing Then : .Caption = VBStrToHPStr(Caption.PadRight(60), 60) : Else : .Caption = VBStrToHPStr(Space(60), 60) : End If
                            If PictureFile IsNot Nothing Then : .PictureFile = VBStrToHPStr(PictureFile.PadRight(80), 80) : Else : .PictureFile = VBStrToHPStr(Space(80), 80) : End If
                            If ServerId IsNot Nothing Then : .ServerId = VBStrToHPStr(ServerId.PadRight(30), 30) : Else : .ServerId = VBStrToHPStr(Space(30), 30) : End If
                            If Port IsNot Nothing Then : .Port = VBStrToHPStr(Port.PadRight(6), 6) : Else : .Port = VBStrToHPStr(Space(6), 6) : End If
                            If AppServerId IsNot Nothing Then : .AppServerId = VBStrToHPStr(AppServerId.PadRight(30), 30) : Else : .AppServerId = VBStrToHPStr(Space(30), 30) : End If
                            If BaseModId IsNot Nothing Then : .BaseModId = VBStrToHPStr(BaseModId.PadRight(20), 20) : Else : .BaseModId = VBStrToHPStr(Space(20), 20) : End If
                            If ModOption IsNot Nothing Then : .ModOption = VBStrToHPStr(ModOption.PadRight(60), 60) : Else : .ModOption = VBStrToHPStr(Space(60), 60) : End If
                            If EnabledFlag IsNot Nothing Then : .EnabledFlag = VBStrToHPStr(EnabledFlag.PadRight(1), 1) : Else : .EnabledFlag = VBStrToHPStr(Space(1), 1) : End If
                            If AccessFlag IsNot Nothing Then : .AccessFlag = VBStrToHPStr(AccessFlag.PadRight(1), 1) : Else : .AccessFlag = VBStrToHPStr(Space(1), 1) : End If
                            If LaunchType IsNot Nothing Then : .LaunchType = VBStrToHPStr(LaunchType.PadRight(1), 1) : Else : .LaunchType = VBStrToHPStr(Space(1), 1) : End If
                            If MaxRunning IsNot Nothing Then : .MaxRunning = VBStrToHPStr(MaxRunning.PadRight(1), 1) : Else : .MaxRunning = VBStrToHPStr(Space(1), 1) : End If
                            If MiscRfu IsNot Nothing Then : .MiscRfu = VBStrToHPStr(MiscRfu.PadRight(16), 16) : Else : .MiscRfu = VBStrToHPStr(Space(16), 16) : End If
                            If Rfu50 IsNot Nothing Then : .Rfu50 = VBStrToHPStr(Rfu50.PadRight(50), 50) : Else : .Rfu50 = VBStrToHPStr(Space(50), 50) : End If
                            ' RunCount, LastRunDate and LastRunTime keep the same relative order
                            ' as in the QDBI branch, but each goes through its COMP converter.
                            .RunCount = VarToCOMP(RunCount, 8, 0)
                            .LastRunDate = VBDateToCOMP(LastRunDate)
                            .LastRunTime = VarToCOMP(LastRunTime, 8, 0)
                            ' This branch uses the same 0-to-7 mapping onto DowFlag_1 to
                            ' DowFlag_8, with the same failure if DowFlag holds fewer than eight
                            ' entries.
                            If DowFlag(0) IsNot Nothing Then : .DowFlag_1 = VBStrToHPStr(DowFlag(0).PadRight(1), 1) : Else : .DowFlag_1 = VBStrToHPStr(Space(1), 1) : End If
                            If DowFlag(1) IsNot Nothing Then : .DowFlag_2 = VBStrToHPStr(DowFlag(1).PadRight(1), 1) : Else : .DowFlag_2 = VBStrToHPStr(Space(1), 1) : End If
                            If DowFlag(2) IsNot Nothing Then : .DowFlag_3 = VBStrToHPStr(DowFlag(2).PadRight(1), 1) : Else : .DowFlag_3 = VBStrToHPStr(Space(1), 1) : End If
                            If DowFlag(3) IsNot Nothing Then : .DowFlag_4 = VBStrToHPStr(DowFlag(3).PadRight(1), 1) : Else : .DowFlag_4 = VBStrToHPStr(Space(1), 1) : End If
                            If DowFlag(4) IsNot Nothing Then : .DowFlag_5 = VBStrToHPStr(DowFlag(4).PadRight(1), 1) : Else : .DowFlag_5 = VBStrToHPStr(Space(1), 1) : End If
                            If DowFlag(5) IsNot Nothing Then : .DowFlag_6 = VBStrToHPStr(DowFlag(5).PadRight(1), 1) : Else : .DowFlag_6 = VBStrToHPStr(Space(1), 1) : End If
                            If DowFlag(6) IsNot Nothing Then : .DowFlag_7 = VBStrToHPStr(DowFlag(6).PadRight(1), 1) : Else : .DowFlag_7 = VBStrToHPStr(Space(1), 1) : End If
                            If DowFlag(7) IsNot Nothing Then : .DowFlag_8 = VBStrToHPStr(DowFlag(7).PadRight(1), 1) : Else : .DowFlag_8 = VBStrToHPStr(Space(1), 1) : End If
                            ' StartTime and EndTime are converted last, just before this record is
                            ' serialized.
                            .StartTime = VarToCOMP(StartTime, 8, 0)
                            .EndTime = VarToCOMP(EndTime, 8, 0)

                            ' Serialization happens only after every sHPInt field has been filled
                            ' from this structure's current values.
                            retval = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' The reporting matches the QDBI branch exactly, so callers cannot tell
                        ' from the message which layout failed.
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_MODULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_MODULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select

            ' Reached only when the selected branch finished without an exception. The result is
            ' whatever string the chosen record's AsString produced.
            Return retval

        End Function

    End Structure

End Class
