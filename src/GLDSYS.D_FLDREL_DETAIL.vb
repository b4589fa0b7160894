' Serializes one D_FLDREL_DETAIL record into a fixed-width string in one of two layouts, chosen by
' the format name passed to AsString. The QDBI layout is built in sQDBIInt, and every other format
' name builds the layout in sHPInt. In both, each string field is right-padded with spaces to its
' column width, or filled with spaces when Nothing, before VBStrToHPStr converts it, while the
' dates and audit time go through numeric converters. The filled helper's own AsString produces
' the returned text, and any failure is shown in a message box and then rethrown as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS
    Partial Public Structure D_FLDREL_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Returns the record as text for the requested layout. The two branches differ in four
        ''' ways: only the non-QDBI layout carries FldrelDIdKey; QDBI converts the dates with
        ''' VBDateToHPUnsignedNum while the other uses VBDateToCOMP; QDBI converts the audit time
        ''' with VarToHPUnsignedNum while the other uses VarToCOMP; and FldrelDAuditId is padded to
        ''' 8 characters for QDBI but to 4 otherwise.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim TempString As String
            ' The format name is matched case-insensitively and ignoring surrounding spaces, so "
            ' qdbi " selects the QDBI layout. An empty name, and Nothing, which VB string
            ' comparison treats as empty, fall to the other layout.
            TempString = Trim(UCase(DataFormatString))
            If TempString = "QDBI" Then
                Try
                    With sQDBIInt
                        ' This pattern repeats for every string field. PadRight brings a short
                        ' value up to the column width: "AB12" becomes "AB12" plus eight spaces
                        ' for the 12-wide id, and a Nothing value becomes all spaces so the column
                        ' is still filled. PadRight never shortens, so a value longer than the
                        ' width reaches VBStrToHPStr at full length, and that converter's handling
                        ' of its width argument decides what is kept.
                        If FldrelDId IsNot Nothing Then
                            .FldrelDId = VBStrToHPStr(FldrelDId.PadRight(12), 12)
                        Else
                            .FldrelDId = VBStrToHPStr(Space(12), 12)
                        End If
                        ' Array slots 0 to 5 map to columns _1 to _6, each 8 characters wide. A
                        ' Nothing array, or one with fewer than six elements, throws here, and the
                        ' Catch below turns that into an ApplicationException.
                        If FldrelDFieldValue(0) IsNot Nothing Then
                            .FldrelDFieldValue_1 = VBStrToHPStr(FldrelDFieldValue(0).PadRight(8), 8)
                        Else
                            .FldrelDFieldValue_1 = VBStrToHPStr(Space(8), 8)
                        End If
                        If FldrelDFieldValue(1) IsNot Nothing Then
                            .FldrelDFieldValue_2 = VBStrToHPStr(FldrelDFieldValue(1).PadRight(8), 8)
                        Else
                            .FldrelDFieldValue_2 = VBStrToHPStr(Space(8), 8)
                        End If
                        If FldrelDFieldValue(2) IsNot Nothing Then
                            .FldrelDFieldValue_3 = VBStrToHPStr(FldrelDFieldValue(2).PadRight(8), 8)
                        Else
                            .FldrelDFieldValue_3 = VBStrToHPStr(Space(8), 8)
                        End If
                        If FldrelDFieldValue(3) IsNot Nothing Then
                            .FldrelDFieldValue_4 = VBStrToHPStr(FldrelDFieldValue(3).PadRight(8), 8)
                        Else
                            .FldrelDFieldValue_4 = VBStrToHPStr(Space(8), 8)
                        End If
                        If FldrelDFieldValue(4) IsNot Nothing Then
                            .FldrelDFieldValue_5 = VBStrToHPStr(FldrelDFieldValue(4).PadRight(8), 8)
                        Else
                            .FldrelDFieldValue_5 = VBStrToHPStr(Space(8), 8)
                        End If
                        If FldrelDFieldValue(5) IsNot Nothing Then
                            .FldrelDFieldValue_6 = VBStrToHPStr(FldrelDFieldValue(5).PadRight(8), 8)
                        Else
                            .FldrelDFieldValue_6 = VBStrToHPStr(Space(8), 8)
                        End If
                        ' Single-character columns: an empty string pads to one space, the same
                        ' result as Nothing.
                        If FldrelDRuleType IsNot Nothing Then
                            .FldrelDRuleType = VBStrToHPStr(FldrelDRuleType.PadRight(1), 1)
                        Else
                            .FldrelDRuleType = VBStrToHPStr(Space(1), 1)
                        End If
                        If FldrelDEnabledFlag IsNot Nothing Then
                            .FldrelDEnabledFlag = VBStrToHPStr(FldrelDEnabledFlag.PadRight(1), 1)
                        Else
                            .FldrelDEnabledFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        ' The eight year columns are each 4 characters wide and are passed as
                        ' text, so no numeric or range check is made on them here.
                        If FldrelDYearStart1 IsNot Nothing Then
                            .FldrelDYearStart1 = VBStrToHPStr(FldrelDYearStart1.PadRight(4), 4)
                        Else
                            .FldrelDYearStart1 = VBStrToHPStr(Space(4), 4)
                        End If
                        If FldrelDYearEnd1 IsNot Nothing Then
                            .FldrelDYearEnd1 = VBStrToHPStr(FldrelDYearEnd1.PadRight(4), 4)
                        Else
                            .FldrelDYearEnd1 = VBStrToHPStr(Space(4), 4)
                        End If
                        If FldrelDYearStart2 IsNot Nothing Then
                            .FldrelDYearStart2 = VBStrToHPStr(FldrelDYearStart2.PadRight(4), 4)
                        Else
                            .FldrelDYearStart2 = VBStrToHPStr(Space(4), 4)
                        End If
                        If FldrelDYearEnd2 IsNot Nothing Then
                            .FldrelDYearEnd2 = VBStrToHPStr(FldrelDYearEnd2.PadRight(4), 4)
                        Else
                            .FldrelDYearEnd2 = VBStrToHPStr(Space(4), 4)
                        End If
                        If FldrelDYearStart3 IsNot Nothing Then
                            .FldrelDYearStart3 = VBStrToHPStr(FldrelDYearStart3.PadRight(4), 4)
                        Else
                            .FldrelDYearStart3 = VBStrToHPStr(Space(4), 4)
                        End If
                        If FldrelDYearEnd3 IsNot Nothing Then
                            .FldrelDYearEnd3 = VBStrToHPStr(FldrelDYearEnd3.PadRight(4), 4)
                        Else
                            .FldrelDYearEnd3 = VBStrToHPStr(Space(4), 4)
                        End If
                        If FldrelDYearStart4 IsNot Nothing Then
                            .FldrelDYearStart4 = VBStrToHPStr(FldrelDYearStart4.PadRight(4), 4)
                        Else
                            .FldrelDYearStart4 = VBStrToHPStr(Space(4), 4)
                        End If
                        If FldrelDYearEnd4 IsNot Nothing Then
                            .FldrelDYearEnd4 = VBStrToHPStr(FldrelDYearEnd4.PadRight(4), 4)
                        Else
                            .FldrelDYearEnd4 = VBStrToHPStr(Space(4), 4)
                        End If
                        ' The dates are not padded strings; they go through VBDateToHPUnsignedNum,
                        ' the numeric form this layout uses, instead of VBStrToHPStr.
                        .FldrelDCdeModDate = VBDateToHPUnsignedNum(FldrelDCdeModDate)
                        .FldrelDAuditDate = VBDateToHPUnsignedNum(FldrelDAuditDate)
                        If FldrelDAuditId IsNot Nothing Then
                            .FldrelDAuditId = VBStrToHPStr(FldrelDAuditId.PadRight(8), 8)
                        Else
                            .FldrelDAuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        ' The width argument 8 is the same one the other branch gives VarToCOMP.
                        ' Option Strict Off lets FldrelDAuditTime be converted implicitly to
                        ' whatever type that parameter expects.
                        .FldrelDAuditTime = VarToHPUnsignedNum(FldrelDAuditTime, 8)
                        ' The string comes from the helper only after all the assignments above
                        ' have run, so a new column must be assigned before this line to appear in
                        ' the output.
                        Return sQDBIInt.AsString
                    End With
                Catch excpt As Exception
                    ' The error is reported twice: first a modal MsgBox, which blocks until it is
                    ' dismissed, then a throw carrying the same text. The original exception is
                    ' not attached as InnerException, so callers see its message and stack trace
                    ' only as embedded text.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" + excpt.Message.ToString + "<stacktrace>" + excpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" + excpt.Message.ToString + "<stacktrace>" + excpt.StackTrace.ToString)
                End Try
            Else
                ' Every format name other than QDBI lands here, building the layout in sHPInt with
                ' the same pad-or-spaces rule for the string fields.
                Try
                    With sHPInt
                        If FldrelDId IsNot Nothing Then
                            .FldrelDId = VBStrToHPStr(FldrelDId.PadRight(12), 12)
                        Else
                            .FldrelDId = VBStrToHPStr(Space(12), 12)
                        End If
                        If FldrelDFieldValue(0) IsNot Nothing Then
                            .FldrelDFieldValue_1 = VBStrToHPStr(FldrelDFieldValue(0).PadRight(8), 8)
                        Else
                            .FldrelDFieldValue_1 = VBStrToHPStr(Space(8), 8)
                        End If
                        If FldrelDFieldValue(1) IsNot Nothing Then
                            .FldrelDFieldValue_2 = VBStrToHPStr(FldrelDFieldValue(1).PadRight(8), 8)
                        Else
                            .FldrelDFieldValue_2 = VBStrToHPStr(Space(8), 8)
                        End If
                        If FldrelDFieldValue(2) IsNot Nothing Then
                            .FldrelDFieldValue_3 = VBStrToHPStr(FldrelDFieldValue(2).PadRight(8), 8)
                        Else
                            .FldrelDFieldValue_3 = VBStrToHPStr(Space(8), 8)
                        End If
                        If FldrelDFieldValue(3) IsNot Nothing Then
                            .FldrelDFieldValue_4 = VBStrToHPStr(FldrelDFieldValue(3).PadRight(8), 8)
                        Else
                            .FldrelDFieldValue_4 = VBStrToHPStr(Space(8), 8)
                        End If
                        If FldrelDFieldValue(4) IsNot Nothing Then
                            .FldrelDFieldValue_5 = VBStrToHPStr(FldrelDFieldValue(4).PadRight(8), 8)
                        Else
                            .FldrelDFieldValue_5 = VBStrToHPStr(Space(8), 8)
                        End If
                        If FldrelDFieldValue(5) IsNot Nothing Then
                            .FldrelDFieldValue_6 = VBStrToHPStr(FldrelDFieldValue(5).PadRight(8), 8)
                        Else
                            .FldrelDFieldValue_6 = VBStrToHPStr(Space(8), 8)
                        End If
                        ' FldrelDIdKey is written only in this layout. It is 12 characters wide,
                        ' like FldrelDId, and follows the same Nothing-to-spaces rule.
                        If FldrelDIdKey IsNot Nothing Then
                            .FldrelDIdKey = VBStrToHPStr(FldrelDIdKey.PadRight(12), 12)
                        Else
                            .FldrelDIdKey = VBStrToHPStr(Space(12), 12)
                        End If
                        If FldrelDRuleType IsNot Nothing Then
                            .FldrelDRuleType = VBStrToHPStr(FldrelDRuleType.PadRight(1), 1)
                        Else
                            .FldrelDRuleType = VBStrToHPStr(Space(1), 1)
                        End If
                        If FldrelDEnabledFlag IsNot Nothing Then
                            .FldrelDEnabledFlag = VBStrToHPStr(FldrelDEnabledFlag.PadRight(1), 1)
                        Else
                            .FldrelDEnabledFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If FldrelDYearStart1 IsNot Nothing Then
                            .FldrelDYearStart1 = VBStrToHPStr(FldrelDYearStart1.PadRight(4), 4)
                        Else
                            .FldrelDYearStart1 = VBStrToHPStr(Space(4), 4)
                        End If
                        If FldrelDYearEnd1 IsNot Nothing Then
                            .FldrelDYearEnd1 = VBStrToHPStr(FldrelDYearEnd1.PadRight(4), 4)
                        Else
                            .FldrelDYearEnd1 = VBStrToHPStr(Space(4), 4)
                        End If
                        If FldrelDYearStart2 IsNot Nothing Then
                            .FldrelDYearStart2 = VBStrToHPStr(FldrelDYearStart2.PadRight(4), 4)
                        Else
                            .FldrelDYearStart2 = VBStrToHPStr(Space(4), 4)
                        End If
                        If FldrelDYearEnd2 IsNot Nothing Then
                            .FldrelDYearEnd2 = VBStrToHPStr(FldrelDYearEnd2.PadRight(4), 4)
                        Else
                            .FldrelDYearEnd2 = VBStrToHPStr(Space(4), 4)
                        End If
                        If FldrelDYearStart3 IsNot Nothing Then
                            .FldrelDYearStart3 = VBStrToHPStr(FldrelDYearStart3.PadRight(4), 4)
                        Else
                            .FldrelDYearStart3 = VBStrToHPStr(Space(4), 4)
                        End If
                        If FldrelDYearEnd3 IsNot Nothing Then
                            .FldrelDYearEnd3 = VBStrToHPStr(FldrelDYearEnd3.PadRight(4), 4)
                        Else
                            .FldrelDYearEnd3 = VBStrToHPStr(Space(4), 4)
                        End If
                        If FldrelDYearStart4 IsNot Nothing Then
                            .FldrelDYearStart4 = VBStrToHPStr(FldrelDYearStart4.PadRight(4), 4)
                        Else
                            .FldrelDYearStart4 = VBStrToHPStr(Space(4), 4)
                        End If
                        If FldrelDYearEnd4 IsNot Nothing Then
                            .FldrelDYearEnd4 = VBStrToHPStr(FldrelDYearEnd4.PadRight(4), 4)
                        Else
                            .FldrelDYearEnd4 = VBStrToHPStr(Space(4), 4)
                        End If
                        ' This layout converts both dates with VBDateToCOMP rather than the
                        ' unsigned-number converter used in the QDBI branch.
                        .FldrelDCdeModDate = VBDateToCOMP(FldrelDCdeModDate)
                        .FldrelDAuditDate = VBDateToCOMP(FldrelDAuditDate)
                        If FldrelDAuditId IsNot Nothing Then
                            ' The audit id is 4 characters here against 8 in the QDBI branch. An
                            ' id of 5 to 8 characters is left unshortened by PadRight(4), so
                            ' VBStrToHPStr's width of 4 decides what is kept.
                            .FldrelDAuditId = VBStrToHPStr(FldrelDAuditId.PadRight(4), 4)
                        Else
                            .FldrelDAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        ' The audit time uses VarToCOMP with the same width argument 8 as the QDBI
                        ' branch's unsigned converter.
                        .FldrelDAuditTime = VarToCOMP(FldrelDAuditTime, 8)
                        ' The result is the text produced by sHPInt's own AsString after the
                        ' fields above are set.
                        Return sHPInt.AsString
                    End With
                Catch excpt As Exception
                    ' The report-then-throw handling matches the QDBI branch and uses identical
                    ' text, so the message does not say which layout was being built when it
                    ' failed.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" + excpt.Message.ToString + "<stacktrace>" + excpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" + excpt.Message.ToString + "<stacktrace>" + excpt.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
End Class
