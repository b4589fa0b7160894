' Turns one operator profile parameter record into a fixed-layout string, in one of two layouts
' picked by the caller's format name. AsString copies every public field into an interface record,
' either sQDBIInt for the QDBI layout or sHPInt for any other name, and asks that record for its
' own AsString text. Before copying, each text field is padded to its fixed width, and Nothing
' becomes all spaces, so no field arrives at the record unset. The two branches differ only in the
' width of the audit id and in the helpers that encode the audit date and time. Both branches
' report a failure to the user in a message box and then rethrow it.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Partial Public Class SYSCTL


    Partial Public Structure D_OP_PROFILE_PRM
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Written as 60 characters in both layouts; a Nothing value becomes 60 spaces.
        ''' </summary>
        Public OpmUserProfile As String '60
        ''' <summary>
        ''' Written as 30 characters in both layouts. For example, "TIMEOUT" (7 characters) goes out
        ''' as "TIMEOUT" followed by 23 spaces.
        ''' </summary>
        Public OpmParmName As String '30
        Public OpmParmValue As String  '60
        ''' <summary>
        ''' The 4 in the trailing note matches only the non-QDBI layout. The QDBI branch pads this
        ''' value to 8 characters, so "AB" goes out as "AB" plus 6 spaces there and as "AB" plus 2
        ''' spaces in the other layout.
        ''' </summary>
        Public OpmAuditId As String '4
        ''' <summary>
        ''' Not padded. It is encoded by VBDateToHPUnsignedNum in the QDBI layout and by
        ''' VBDateToCOMP in the other, so its width on the wire is set by those helpers.
        ''' </summary>
        Public OpmAuditDate As Date '11
        ''' <summary>
        ''' Both layouts pass 8 and 0 along with the value, so only the choice of encoder
        ''' (VarToHPUnsignedNum or VarToCOMP) differs between them.
        ''' </summary>
        Public OpmAuditTime As Integer '8
        ''' <summary>
        ''' VBFixedArray(19) declares bounds 0 to 19, which is 20 one-character flags. AsString
        ''' reads every index from 0 to 19, so the array must already be allocated with at least 20
        ''' elements. If it is Nothing or shorter, the first access that fails throws inside the Try
        ''' and ends in the message box and rethrow.
        ''' </summary>
        <ArraySize(19), VBFixedArrayAttribute(19)> Public OpmMiscFlag() As String


        ''' <summary>
        ''' Builds the whole record string in one call. The result is whatever AsString returns on
        ''' the filled interface record, so the total length and the field order come from that
        ''' record, not from this method.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim sRet As String
            Dim sDataFormat As String

            ' The comparison ignores case and surrounding spaces, so " qdbi " selects the QDBI
            ' layout. Nothing, blank text or any other name can never equal "QDBI" and falls
            ' through to the other layout.
            sDataFormat = Trim(UCase(DataFormatString))
            If sDataFormat = "QDBI" Then
                Try
                    ' Each call overwrites every field assigned below in sQDBIInt. No field is
                    ' cleared first, so the result depends on this full sequence of assignments.
                    With sQDBIInt
                        ' PadRight only lengthens a string and never shortens it. A value longer
                        ' than 60 reaches VBStrToHPStr at its full length, along with the width
                        ' 60.
                        If OpmUserProfile IsNot Nothing Then
                            .OpmUserProfile = VBStrToHPStr(OpmUserProfile.PadRight(60), 60)
                        Else
                            .OpmUserProfile = VBStrToHPStr(Space(60), 60)
                        End If
                        If OpmParmName IsNot Nothing Then
                            .OpmParmName = VBStrToHPStr(OpmParmName.PadRight(30), 30)
                        Else
                            .OpmParmName = VBStrToHPStr(Space(30), 30)
                        End If
                        If OpmParmValue IsNot Nothing Then
                            .OpmParmValue = VBStrToHPStr(OpmParmValue.PadRight(60), 60)
                        Else
                            .OpmParmValue = VBStrToHPStr(Space(60), 60)
                        End If
                        ' QDBI layout: the audit id is padded to 8 characters here, twice the 4
                        ' used in the non-QDBI branch.
                        If OpmAuditId IsNot Nothing Then
                            .OpmAuditId = VBStrToHPStr(OpmAuditId.PadRight(8), 8)
                        Else
                            .OpmAuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        ' This is the QDBI-specific date encoding. The other branch uses
                        ' VBDateToCOMP for the same field.
                        .OpmAuditDate = VBDateToHPUnsignedNum(OpmAuditDate)
                        ' This is the QDBI-specific numeric encoding of the audit time. The other
                        ' branch calls VarToCOMP with the same 8 and 0 arguments.
                        .OpmAuditTime = VarToHPUnsignedNum(OpmAuditTime, 8, 0)
                        ' The zero-based array index maps to a one-based target field: index 0
                        ' goes to OpmMiscFlag_1, and so on up to index 19 in OpmMiscFlag_20. A
                        ' Nothing entry is written as one space; an entry longer than one
                        ' character reaches VBStrToHPStr unshortened.
                        If OpmMiscFlag(0) IsNot Nothing Then
                            .OpmMiscFlag_1 = VBStrToHPStr(OpmMiscFlag(0).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_1 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(1) IsNot Nothing Then
                            .OpmMiscFlag_2 = VBStrToHPStr(OpmMiscFlag(1).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_2 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(2) IsNot Nothing Then
                            .OpmMiscFlag_3 = VBStrToHPStr(OpmMiscFlag(2).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_3 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(3) IsNot Nothing Then
                            .OpmMiscFlag_4 = VBStrToHPStr(OpmMiscFlag(3).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_4 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(4) IsNot Nothing Then
                            .OpmMiscFlag_5 = VBStrToHPStr(OpmMiscFlag(4).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_5 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(5) IsNot Nothing Then
                            .OpmMiscFlag_6 = VBStrToHPStr(OpmMiscFlag(5).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_6 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(6) IsNot Nothing Then
                            .OpmMiscFlag_7 = VBStrToHPStr(OpmMiscFlag(6).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_7 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(7) IsNot Nothing Then
                            .OpmMiscFlag_8 = VBStrToHPStr(OpmMiscFlag(7).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_8 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(8) IsNot Nothing Then
                            .OpmMiscFlag_9 = VBStrToHPStr(OpmMiscFlag(8).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_9 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(9) IsNot Nothing Then
                            .OpmMiscFlag_10 = VBStrToHPStr(OpmMiscFlag(9).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_10 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(10) IsNot Nothing Then
                            .OpmMiscFlag_11 = VBStrToHPStr(OpmMiscFlag(10).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_11 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(11) IsNot Nothing Then
                            .OpmMiscFlag_12 = VBStrToHPStr(OpmMiscFlag(11).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_12 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(12) IsNot Nothing Then
                            .OpmMiscFlag_13 = VBStrToHPStr(OpmMiscFlag(12).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_13 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(13) IsNot Nothing Then
                            .OpmMiscFlag_14 = VBStrToHPStr(OpmMiscFlag(13).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_14 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(14) IsNot Nothing Then
                            .OpmMiscFlag_15 = VBStrToHPStr(OpmMiscFlag(14).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_15 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(15) IsNot Nothing Then
                            .OpmMiscFlag_16 = VBStrToHPStr(OpmMiscFlag(15).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_16 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(16) IsNot Nothing Then
                            .OpmMiscFlag_17 = VBStrToHPStr(OpmMiscFlag(16).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_17 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(17) IsNot Nothing Then
                            .OpmMiscFlag_18 = VBStrToHPStr(OpmMiscFlag(17).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_18 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(18) IsNot Nothing Then
                            .OpmMiscFlag_19 = VBStrToHPStr(OpmMiscFlag(18).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_19 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(19) IsNot Nothing Then
                            .OpmMiscFlag_20 = VBStrToHPStr(OpmMiscFlag(19).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_20 = VBStrToHPStr(Space(1), 1)
                        End If
                        ' Read only after all the assignments above, so the string reflects the
                        ' complete record built during this call.
                        sRet = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' Shows the error text and stack trace to the user before rethrowing. A caller
                    ' running without a user interface still reaches this dialog before it gets
                    ' the exception.
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new ApplicationException carries only the text. The original exception
                    ' is not attached as InnerException, so callers can match on the message but
                    ' not on the original exception type.
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' This branch handles every format name other than QDBI, including an empty one.
                ' It fills sHPInt with the same field-by-field sequence used for the QDBI record.
                Try
                    ' As with sQDBIInt, each call overwrites the listed fields of the shared
                    ' sHPInt record and then reads them back through its AsString.
                    With sHPInt
                        If OpmUserProfile IsNot Nothing Then
                            .OpmUserProfile = VBStrToHPStr(OpmUserProfile.PadRight(60), 60)
                        Else
                            .OpmUserProfile = VBStrToHPStr(Space(60), 60)
                        End If
                        If OpmParmName IsNot Nothing Then
                            .OpmParmName = VBStrToHPStr(OpmParmName.PadRight(30), 30)
                        Else
                            .OpmParmName = VBStrToHPStr(Space(30), 30)
                        End If
                        If OpmParmValue IsNot Nothing Then
                            .OpmParmValue = VBStrToHPStr(OpmParmValue.PadRight(60), 60)
                        Else
                            .OpmParmValue = VBStrToHPStr(Space(60), 60)
                        End If
                        If OpmAuditId IsNot Nothing Then
                            ' In this layout the audit id takes 4 characters, matching the field's
                            ' trailing note. A Nothing value becomes 4 spaces.
                            .OpmAuditId = VBStrToHPStr(OpmAuditId.PadRight(4), 4)
                        Else
                            .OpmAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        ' This layout's date encoding. The QDBI branch uses VBDateToHPUnsignedNum
                        ' for the same field instead.
                        .OpmAuditDate = VBDateToCOMP(OpmAuditDate)
                        ' The same value and the same 8 and 0 arguments as in the QDBI branch, but
                        ' encoded through VarToCOMP.
                        .OpmAuditTime = VarToCOMP(OpmAuditTime, 8, 0)
                        ' The same index-to-field mapping as in the QDBI branch: index 0 to
                        ' OpmMiscFlag_1, up to index 19 to OpmMiscFlag_20, each written as one
                        ' character.
                        If OpmMiscFlag(0) IsNot Nothing Then
                            .OpmMiscFlag_1 = VBStrToHPStr(OpmMiscFlag(0).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_1 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(1) IsNot Nothing Then
                            .OpmMiscFlag_2 = VBStrToHPStr(OpmMiscFlag(1).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_2 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(2) IsNot Nothing Then
                            .OpmMiscFlag_3 = VBStrToHPStr(OpmMiscFlag(2).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_3 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(3) IsNot Nothing Then
                            .OpmMiscFlag_4 = VBStrToHPStr(OpmMiscFlag(3).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_4 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(4) IsNot Nothing Then
                            .OpmMiscFlag_5 = VBStrToHPStr(OpmMiscFlag(4).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_5 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(5) IsNot Nothing Then
                            .OpmMiscFlag_6 = VBStrToHPStr(OpmMiscFlag(5).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_6 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(6) IsNot Nothing Then
                            .OpmMiscFlag_7 = VBStrToHPStr(OpmMiscFlag(6).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_7 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(7) IsNot Nothing Then
                            .OpmMiscFlag_8 = VBStrToHPStr(OpmMiscFlag(7).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_8 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(8) IsNot Nothing Then
                            .OpmMiscFlag_9 = VBStrToHPStr(OpmMiscFlag(8).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_9 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(9) IsNot Nothing Then
                            .OpmMiscFlag_10 = VBStrToHPStr(OpmMiscFlag(9).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_10 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(10) IsNot Nothing Then
                            .OpmMiscFlag_11 = VBStrToHPStr(OpmMiscFlag(10).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_11 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(11) IsNot Nothing Then
                            .OpmMiscFlag_12 = VBStrToHPStr(OpmMiscFlag(11).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_12 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(12) IsNot Nothing Then
                            .OpmMiscFlag_13 = VBStrToHPStr(OpmMiscFlag(12).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_13 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(13) IsNot Nothing Then
                            .OpmMiscFlag_14 = VBStrToHPStr(OpmMiscFlag(13).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_14 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(14) IsNot Nothing Then
                            .OpmMiscFlag_15 = VBStrToHPStr(OpmMiscFlag(14).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_15 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(15) IsNot Nothing Then
                            .OpmMiscFlag_16 = VBStrToHPStr(OpmMiscFlag(15).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_16 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(16) IsNot Nothing Then
                            .OpmMiscFlag_17 = VBStrToHPStr(OpmMiscFlag(16).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_17 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(17) IsNot Nothing Then
                            .OpmMiscFlag_18 = VBStrToHPStr(OpmMiscFlag(17).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_18 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(18) IsNot Nothing Then
                            .OpmMiscFlag_19 = VBStrToHPStr(OpmMiscFlag(18).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_19 = VBStrToHPStr(Space(1), 1)
                        End If
                        If OpmMiscFlag(19) IsNot Nothing Then
                            .OpmMiscFlag_20 = VBStrToHPStr(OpmMiscFlag(19).PadRight(1), 1)
                        Else
                            .OpmMiscFlag_20 = VBStrToHPStr(Space(1), 1)
                        End If
                        ' sRet is set only at the end of a branch. Any exception before this point
                        ' leaves through the Catch, so the method never returns an unset result.
                        sRet = sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' The same notice and rethrow as in the QDBI branch. The text does not say
                    ' which layout was being built.
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            ' Setting the function name and then returning the same value gives the same result
            ' either way; Return is what ends the method.
            AsString = sRet
            Return sRet

        End Function

    End Structure



End Class
