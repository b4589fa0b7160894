' Serializes one PCDREC record into a fixed-layout string, in one of two formats chosen by the
' caller's format code. For "QDBI", every field of the structure goes through a QSSHPNET converter
' into the sQDBIInt member, and sQDBIInt.AsString produces the result. For any other code, only
' PcdDiNo is converted into sHPInt, and sHPInt.AsString produces the result. String fields are
' right-padded to a fixed width or replaced by spaces when Nothing, numeric fields are passed with
' a pair of size arguments, and dates use a separate date converter. A failure in either branch is
' shown in a message box and then rethrown as an ApplicationException.
Imports System
Imports LorroZo.TELTANORNetBase
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY
    Partial Public Structure PCDREC
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString, so callers that hold only the interface reach
        ''' this method. It reads the structure's own fields and writes either sQDBIInt or sHPInt
        ''' before serializing that member, so the written member still holds the converted values
        ''' after the call returns. The format argument decides the branch. Nothing else about the
        ''' record changes which fields are written.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Has no initial value. Every path through the Select either assigns it or throws, so
            ' the Return at the end never sees it unassigned.
            Dim retstr As String

            ' UCase and Trim normalize the code before matching, so "qdbi", "Qdbi" and " QDBI "
            ' all select the QDBI branch, while something like "QDB" or "QDBIX" falls to Case
            ' Else.
            Dim converted_DataFormatString As String = Trim(UCase(DataFormatString))
            ' There are exactly two outcomes: the literal "QDBI" after normalization, or
            ' everything else.
            Select Case converted_DataFormatString
                ' Copies every field in record order: first the key fields (PcdDiNo, PcdSsn,
                ' PcdRecNumber, PcdRecType, PcdVdCount, PcdVersion), then three groups suffixed
                ' _1, _2 and _3. The three groups use identical converters, widths and size
                ' arguments, so a change to one group's field normally has to be mirrored in the
                ' other two to keep them matched.
                Case "QDBI"
                    Try
                        ' With targets the sQDBIInt member, so each ".Name =" line below writes
                        ' into that member rather than into the structure's own field of the same
                        ' name, which appears on the right-hand side.
                        With sQDBIInt
                            ' In this branch PcdDiNo goes through InflateString with width 3 and
                            ' fill character "0". The other branch converts it with
                            ' VarToHPUnsignedNum(…, 2, 0) instead, so the two formats encode this
                            ' key differently and edits to one do not carry over to the other.
                            .PcdDiNo = QSSHPNET.InflateString(PcdDiNo, 3, "0", False)
                            ' The numeric key fields use the unsigned HP converter with the pair
                            ' (9, 0). The money and percentage fields further down use the signed
                            ' QDBI converter instead, so keep each field on the converter it
                            ' already uses.
                            .PcdSsn = QSSHPNET.VarToHPUnsignedNum(PcdSsn, 9, 0)
                            .PcdRecNumber = QSSHPNET.VarToHPUnsignedNum(PcdRecNumber, 9, 0)
                            ' Null-guard pattern repeated for every string field in this branch. A
                            ' non-null value is right-padded to the field width, and VBStrToHPStr
                            ' is given that same width. Nothing is replaced by that many spaces.
                            ' For example, PcdRecType "A" becomes "A " at width 2, and Nothing
                            ' becomes two spaces. PadRight never shortens, so a value longer than
                            ' the width reaches VBStrToHPStr at its full length.
                            If PcdRecType IsNot Nothing Then
                                .PcdRecType = QSSHPNET.VBStrToHPStr(PcdRecType.PadRight(2), 2)
                            Else
                                ' The Else arm always produces a string of exactly the field
                                ' width, so an unset field still occupies its full slot instead of
                                ' throwing on the PadRight call above.
                                .PcdRecType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcdVdCount is the only key field with the unsigned pair (2, 0). Its
                            ' width is smaller than the (9, 0) used for the SSN and record number.
                            .PcdVdCount = QSSHPNET.VarToHPUnsignedNum(PcdVdCount, 2, 0)
                            If PcdVersion IsNot Nothing Then
                                .PcdVersion = QSSHPNET.VBStrToHPStr(PcdVersion.PadRight(1), 1)
                            Else
                                .PcdVersion = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If PcdFreq_1 IsNot Nothing Then
                                .PcdFreq_1 = QSSHPNET.VBStrToHPStr(PcdFreq_1.PadRight(2), 2)
                            Else
                                .PcdFreq_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If PcdVdNo_1 IsNot Nothing Then
                                .PcdVdNo_1 = QSSHPNET.VBStrToHPStr(PcdVdNo_1.PadRight(4), 4)
                            Else
                                .PcdVdNo_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Every amount field in a group passes (5, 2) to the signed converter:
                            ' employee, employer, limit, balance, minimum and maximum. All of them
                            ' therefore share one encoding size.
                            .PcdEmpeAmount_1 = QSSHPNET.VarToQDBISignedNum(PcdEmpeAmount_1, 5, 2)
                            .PcdEmprAmount_1 = QSSHPNET.VarToQDBISignedNum(PcdEmprAmount_1, 5, 2)
                            If PcdIdentNo_1 IsNot Nothing Then
                                .PcdIdentNo_1 = QSSHPNET.VBStrToHPStr(PcdIdentNo_1.PadRight(4), 4)
                            Else
                                .PcdIdentNo_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If PcdSubjectivity_1 IsNot Nothing Then
                                .PcdSubjectivity_1 = QSSHPNET.VBStrToHPStr(PcdSubjectivity_1.PadRight(2), 2)
                            Else
                                .PcdSubjectivity_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .PcdLimitAmount_1 = QSSHPNET.VarToQDBISignedNum(PcdLimitAmount_1, 5, 2)
                            If PcdType_1 IsNot Nothing Then
                                .PcdType_1 = QSSHPNET.VBStrToHPStr(PcdType_1.PadRight(1), 1)
                            Else
                                .PcdType_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If PcdFlag_1 IsNot Nothing Then
                                .PcdFlag_1 = QSSHPNET.VBStrToHPStr(PcdFlag_1.PadRight(1), 1)
                            Else
                                .PcdFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .PcdBalAmount_1 = QSSHPNET.VarToQDBISignedNum(PcdBalAmount_1, 5, 2)
                            ' The employee and employer percentages pass (3, 4), a different pair
                            ' from the amounts. Copying an amount line to make a new percentage
                            ' field, or the reverse, would silently change the encoding.
                            .PcdEmpePct_1 = QSSHPNET.VarToQDBISignedNum(PcdEmpePct_1, 3, 4)
                            .PcdEmprPct_1 = QSSHPNET.VarToQDBISignedNum(PcdEmprPct_1, 3, 4)
                            If PcdRule_1 IsNot Nothing Then
                                .PcdRule_1 = QSSHPNET.VBStrToHPStr(PcdRule_1.PadRight(2), 2)
                            Else
                                .PcdRule_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If PcdDecBal_1 IsNot Nothing Then
                                .PcdDecBal_1 = QSSHPNET.VBStrToHPStr(PcdDecBal_1.PadRight(1), 1)
                            Else
                                .PcdDecBal_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If PcdFlagRfu_1 IsNot Nothing Then
                                .PcdFlagRfu_1 = QSSHPNET.VBStrToHPStr(PcdFlagRfu_1.PadRight(1), 1)
                            Else
                                .PcdFlagRfu_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .PcdMinAmount_1 = QSSHPNET.VarToQDBISignedNum(PcdMinAmount_1, 5, 2)
                            .PcdMaxAmount_1 = QSSHPNET.VarToQDBISignedNum(PcdMaxAmount_1, 5, 2)
                            If PcdPlan_1 IsNot Nothing Then
                                .PcdPlan_1 = QSSHPNET.VBStrToHPStr(PcdPlan_1.PadRight(4), 4)
                            Else
                                .PcdPlan_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Dates take no size arguments. VBDateToHPUnsignedNum is called on the
                            ' date value alone, and it is used the same way for the start, end and
                            ' audit dates in all three groups.
                            .PcdDateStart_1 = QSSHPNET.VBDateToHPUnsignedNum(PcdDateStart_1)
                            .PcdDateEnd_1 = QSSHPNET.VBDateToHPUnsignedNum(PcdDateEnd_1)
                            ' The compensation basis fields pass (7, 2), the largest pair used for
                            ' any numeric field in this record.
                            .PcdEmpeCompBasis_1 = QSSHPNET.VarToQDBISignedNum(PcdEmpeCompBasis_1, 7, 2)
                            .PcdEmprCompBasis_1 = QSSHPNET.VarToQDBISignedNum(PcdEmprCompBasis_1, 7, 2)
                            If PcdAuditValidFlag_1 IsNot Nothing Then
                                .PcdAuditValidFlag_1 = QSSHPNET.VBStrToHPStr(PcdAuditValidFlag_1.PadRight(1), 1)
                            Else
                                .PcdAuditValidFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If PcdAuditId_1 IsNot Nothing Then
                                .PcdAuditId_1 = QSSHPNET.VBStrToHPStr(PcdAuditId_1.PadRight(8), 8)
                            Else
                                .PcdAuditId_1 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .PcdAuditDate_1 = QSSHPNET.VBDateToHPUnsignedNum(PcdAuditDate_1)
                            ' PcdRfu is the widest string field, at 23 characters. It follows the
                            ' same pad-or-spaces guard as the narrower fields.
                            If PcdRfu_1 IsNot Nothing Then
                                .PcdRfu_1 = QSSHPNET.VBStrToHPStr(PcdRfu_1.PadRight(23), 23)
                            Else
                                .PcdRfu_1 = QSSHPNET.VBStrToHPStr(Space(23), 23)
                            End If
                            ' The second group starts here. It repeats the first group line for
                            ' line with _2 fields: the same widths, the same (5, 2), (3, 4) and
                            ' (7, 2) pairs, and the same date handling.
                            If PcdFreq_2 IsNot Nothing Then
                                .PcdFreq_2 = QSSHPNET.VBStrToHPStr(PcdFreq_2.PadRight(2), 2)
                            Else
                                .PcdFreq_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If PcdVdNo_2 IsNot Nothing Then
                                .PcdVdNo_2 = QSSHPNET.VBStrToHPStr(PcdVdNo_2.PadRight(4), 4)
                            Else
                                .PcdVdNo_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .PcdEmpeAmount_2 = QSSHPNET.VarToQDBISignedNum(PcdEmpeAmount_2, 5, 2)
                            .PcdEmprAmount_2 = QSSHPNET.VarToQDBISignedNum(PcdEmprAmount_2, 5, 2)
                            If PcdIdentNo_2 IsNot Nothing Then
                                .PcdIdentNo_2 = QSSHPNET.VBStrToHPStr(PcdIdentNo_2.PadRight(4), 4)
                            Else
                                .PcdIdentNo_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If PcdSubjectivity_2 IsNot Nothing Then
                                .PcdSubjectivity_2 = QSSHPNET.VBStrToHPStr(PcdSubjectivity_2.PadRight(2), 2)
                            Else
                                .PcdSubjectivity_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .PcdLimitAmount_2 = QSSHPNET.VarToQDBISignedNum(PcdLimitAmount_2, 5, 2)
                            If PcdType_2 IsNot Nothing Then
                                .PcdType_2 = QSSHPNET.VBStrToHPStr(PcdType_2.PadRight(1), 1)
                            Else
                                .PcdType_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If PcdFlag_2 IsNot Nothing Then
                                .PcdFlag_2 = QSSHPNET.VBStrToHPStr(PcdFlag_2.PadRight(1), 1)
                            Else
                                .PcdFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .PcdBalAmount_2 = QSSHPNET.VarToQDBISignedNum(PcdBalAmount_2, 5, 2)
                            .PcdEmpePct_2 = QSSHPNET.VarToQDBISignedNum(PcdEmpePct_2, 3, 4)
                            .PcdEmprPct_2 = QSSHPNET.VarToQDBISignedNum(PcdEmprPct_2, 3, 4)
                            If PcdRule_2 IsNot Nothing Then
                                .PcdRule_2 = QSSHPNET.VBStrToHPStr(PcdRule_2.PadRight(2), 2)
                            Else
                                .PcdRule_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If PcdDecBal_2 IsNot Nothing Then
                                .PcdDecBal_2 = QSSHPNET.VBStrToHPStr(PcdDecBal_2.PadRight(1), 1)
                            Else
                                .PcdDecBal_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If PcdFlagRfu_2 IsNot Nothing Then
                                .PcdFlagRfu_2 = QSSHPNET.VBStrToHPStr(PcdFlagRfu_2.PadRight(1), 1)
                            Else
                                .PcdFlagRfu_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .PcdMinAmount_2 = QSSHPNET.VarToQDBISignedNum(PcdMinAmount_2, 5, 2)
                            .PcdMaxAmount_2 = QSSHPNET.VarToQDBISignedNum(PcdMaxAmount_2, 5, 2)
                            If PcdPlan_2 IsNot Nothing Then
                                .PcdPlan_2 = QSSHPNET.VBStrToHPStr(PcdPlan_2.PadRight(4), 4)
                            Else
                                .PcdPlan_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .PcdDateStart_2 = QSSHPNET.VBDateToHPUnsignedNum(PcdDateStart_2)
                            .PcdDateEnd_2 = QSSHPNET.VBDateToHPUnsignedNum(PcdDateEnd_2)
                            .PcdEmpeCompBasis_2 = QSSHPNET.VarToQDBISignedNum(PcdEmpeCompBasis_2, 7, 2)
                            .PcdEmprCompBasis_2 = QSSHPNET.VarToQDBISignedNum(PcdEmprCompBasis_2, 7, 2)
                            If PcdAuditValidFlag_2 IsNot Nothing Then
                                .PcdAuditValidFlag_2 = QSSHPNET.VBStrToHPStr(PcdAuditValidFlag_2.PadRight(1), 1)
                            Else
                                .PcdAuditValidFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If PcdAuditId_2 IsNot Nothing Then
                                .PcdAuditId_2 = QSSHPNET.VBStrToHPStr(PcdAuditId_2.PadRight(8), 8)
                            Else
                                .PcdAuditId_2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .PcdAuditDate_2 = QSSHPNET.VBDateToHPUnsignedNum(PcdAuditDate_2)
                            If PcdRfu_2 IsNot Nothing Then
                                .PcdRfu_2 = QSSHPNET.VBStrToHPStr(PcdRfu_2.PadRight(23), 23)
                            Else
                                .PcdRfu_2 = QSSHPNET.VBStrToHPStr(Space(23), 23)
                            End If
                            ' The third group starts here and has the same layout as the first
                            ' two. It ends with PcdRfu_3, the last field written before
                            ' serialization.
                            If PcdFreq_3 IsNot Nothing Then
                                .PcdFreq_3 = QSSHPNET.VBStrToHPStr(PcdFreq_3.PadRight(2), 2)
                            Else
                                .PcdFreq_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If PcdVdNo_3 IsNot Nothing Then
                                .PcdVdNo_3 = QSSHPNET.VBStrToHPStr(PcdVdNo_3.PadRight(4), 4)
                            Else
                                .PcdVdNo_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .PcdEmpeAmount_3 = QSSHPNET.VarToQDBISignedNum(PcdEmpeAmount_3, 5, 2)
                            .PcdEmprAmount_3 = QSSHPNET.VarToQDBISignedNum(PcdEmprAmount_3, 5, 2)
                            If PcdIdentNo_3 IsNot Nothing Then
                                .PcdIdentNo_3 = QSSHPNET.VBStrToHPStr(PcdIdentNo_3.PadRight(4), 4)
                            Else
                                .PcdIdentNo_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If PcdSubjectivity_3 IsNot Nothing Then
                                .PcdSubjectivity_3 = QSSHPNET.VBStrToHPStr(PcdSubjectivity_3.PadRight(2), 2)
                            Else
                                .PcdSubjectivity_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .PcdLimitAmount_3 = QSSHPNET.VarToQDBISignedNum(PcdLimitAmount_3, 5, 2)
                            If PcdType_3 IsNot Nothing Then
                                .PcdType_3 = QSSHPNET.VBStrToHPStr(PcdType_3.PadRight(1), 1)
                            Else
                                .PcdType_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If PcdFlag_3 IsNot Nothing Then
                                .PcdFlag_3 = QSSHPNET.VBStrToHPStr(PcdFlag_3.PadRight(1), 1)
                            Else
                                .PcdFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .PcdBalAmount_3 = QSSHPNET.VarToQDBISignedNum(PcdBalAmount_3, 5, 2)
                            .PcdEmpePct_3 = QSSHPNET.VarToQDBISignedNum(PcdEmpePct_3, 3, 4)
                            .PcdEmprPct_3 = QSSHPNET.VarToQDBISignedNum(PcdEmprPct_3, 3, 4)
                            If PcdRule_3 IsNot Nothing Then
                                .PcdRule_3 = QSSHPNET.VBStrToHPStr(PcdRule_3.PadRight(2), 2)
                            Else
                                .PcdRule_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If PcdDecBal_3 IsNot Nothing Then
                                .PcdDecBal_3 = QSSHPNET.VBStrToHPStr(PcdDecBal_3.PadRight(1), 1)
                            Else
                                .PcdDecBal_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If PcdFlagRfu_3 IsNot Nothing Then
                                .PcdFlagRfu_3 = QSSHPNET.VBStrToHPStr(PcdFlagRfu_3.PadRight(1), 1)
                            Else
                                .PcdFlagRfu_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .PcdMinAmount_3 = QSSHPNET.VarToQDBISignedNum(PcdMinAmount_3, 5, 2)
                            .PcdMaxAmount_3 = QSSHPNET.VarToQDBISignedNum(PcdMaxAmount_3, 5, 2)
                            If PcdPlan_3 IsNot Nothing Then
                                .PcdPlan_3 = QSSHPNET.VBStrToHPStr(PcdPlan_3.PadRight(4), 4)
                            Else
                                .PcdPlan_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .PcdDateStart_3 = QSSHPNET.VBDateToHPUnsignedNum(PcdDateStart_3)
                            .PcdDateEnd_3 = QSSHPNET.VBDateToHPUnsignedNum(PcdDateEnd_3)
                            .PcdEmpeCompBasis_3 = QSSHPNET.VarToQDBISignedNum(PcdEmpeCompBasis_3, 7, 2)
                            .PcdEmprCompBasis_3 = QSSHPNET.VarToQDBISignedNum(PcdEmprCompBasis_3, 7, 2)
                            If PcdAuditValidFlag_3 IsNot Nothing Then
                                .PcdAuditValidFlag_3 = QSSHPNET.VBStrToHPStr(PcdAuditValidFlag_3.PadRight(1), 1)
                            Else
                                .PcdAuditValidFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If PcdAuditId_3 IsNot Nothing Then
                                .PcdAuditId_3 = QSSHPNET.VBStrToHPStr(PcdAuditId_3.PadRight(8), 8)
                            Else
                                .PcdAuditId_3 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .PcdAuditDate_3 = QSSHPNET.VBDateToHPUnsignedNum(PcdAuditDate_3)
                            If PcdRfu_3 IsNot Nothing Then
                                .PcdRfu_3 = QSSHPNET.VBStrToHPStr(PcdRfu_3.PadRight(23), 23)
                            Else
                                .PcdRfu_3 = QSSHPNET.VBStrToHPStr(Space(23), 23)
                            End If
                        End With
                        ' Serialization happens only after the With block has filled every member.
                        ' An exception from any single field conversion therefore skips this line,
                        ' so no partially converted string is ever returned.
                        retstr = sQDBIInt.AsString
                    Catch ex As Exception
                        ' The handler covers both the field conversions and the serialization.
                        ' MsgBox shows a modal dialog, so the rethrow below runs only after the
                        ' dialog is dismissed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PCDREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        ' The new ApplicationException carries the original message and stack
                        ' trace only as text. The original exception is not passed as an inner
                        ' exception, so callers cannot see its type and can only inspect this
                        ' message string.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PCDREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try

                ' Any code other than "QDBI" lands here, including an empty string and codes that
                ' differ only by extra characters.
                Case Else
                    Try
                        ' In this branch only PcdDiNo is written into sHPInt, using the unsigned
                        ' pair (2, 0). All other members of sHPInt keep whatever values they
                        ' already held when sHPInt.AsString serializes it.
                        sHPInt.PcdDiNo = QSSHPNET.VarToHPUnsignedNum(PcdDiNo, 2, 0)
                        ' Serialization is delegated to sHPInt.AsString. This mirrors the QDBI
                        ' branch, which delegates to sQDBIInt.AsString.
                        retstr = sHPInt.AsString
                    Catch ex As Exception
                        ' The same message box and rethrow as the QDBI handler, with an identical
                        ' message text, so the text alone does not tell which branch failed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PCDREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PCDREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select

            ' This is the single exit point. By this line retstr holds the serialized string from
            ' whichever branch ran, because both failure paths throw before reaching it.
            Return retstr
        End Function

    End Structure
End Class
