' Serializes one plan-code record into a fixed-width text layout, picking one of two layouts by
' the format name the caller passes. AsString copies every public field into one of two internal
' layout structures, sQDBIInt or sHPInt, and returns that structure's own AsString. Text fields
' are padded to a fixed width, and Nothing becomes all spaces. Dates and numbers go through
' format-specific QSSHPNET helpers. The two layouts differ in some widths and in which fields they
' include. Each call overwrites the chosen structure before reading it, so no order of calls is
' needed beyond setting the fields first.
Imports LorroZo.TELTANORNetBase
Partial Public Class BENMGT


    Partial Structure M_PLAN_CODE
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Declaratations"
        'Private variables used for structure
        'Public data elements
#End Region

        ''' <summary>
        ''' Builds the record text for the requested layout, filling sQDBIInt when the normalized
        ''' format is "QDBI" and sHPInt for any other value. The returned string is whatever that
        ''' structure's AsString produces after every field has been loaded.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString

            ' Uppercasing and trimming make the match ignore case and surrounding blanks, so "
            ' qdbi " becomes "QDBI". Every other value, including an empty string, falls through
            ' to the HP branch.
            Dim tCurCult As String = Trim(UCase(DataFormatString))

            ' In this layout BpcDist is three wide and goes through InflateString with "0" as its
            ' fill argument, while the HP layout uses two plain characters. The QDBI layout also
            ' has no BpcVeDist or BpcRfu.
            If tCurCult = "QDBI" Then 'Call for instantiation of QDBI formatted data
                Try
                    'Load variables to structure
                    With sQDBIInt
                        'Start moving variables to the structure
                        If Not BpcDist Is Nothing Then .BpcDist = QSSHPNET.InflateString(BpcDist.PadRight(3), 3, "0", False) Else .BpcDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' Each text field follows one rule: a non-Nothing value is right-padded
                        ' with spaces to the field width, for example "AB" to "AB  " for width 4.
                        ' Nothing is replaced by that many spaces. PadRight never shortens, so a
                        ' longer value reaches the helper at full length, with the width passed
                        ' alongside.
                        If Not BpcPlan Is Nothing Then .BpcPlan = QSSHPNET.VBStrToHPStr(BpcPlan.PadRight(4), 4) Else .BpcPlan = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not BpcName Is Nothing Then .BpcName = QSSHPNET.VBStrToHPStr(BpcName.PadRight(30), 30) Else .BpcName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not BpcNameAbbr Is Nothing Then .BpcNameAbbr = QSSHPNET.VBStrToHPStr(BpcNameAbbr.PadRight(8), 8) Else .BpcNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not BpcPayeeName Is Nothing Then .BpcPayeeName = QSSHPNET.VBStrToHPStr(BpcPayeeName.PadRight(30), 30) Else .BpcPayeeName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not BpcAddr1 Is Nothing Then .BpcAddr1 = QSSHPNET.VBStrToHPStr(BpcAddr1.PadRight(30), 30) Else .BpcAddr1 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not BpcAddr2 Is Nothing Then .BpcAddr2 = QSSHPNET.VBStrToHPStr(BpcAddr2.PadRight(30), 30) Else .BpcAddr2 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not BpcAddr3 Is Nothing Then .BpcAddr3 = QSSHPNET.VBStrToHPStr(BpcAddr3.PadRight(30), 30) Else .BpcAddr3 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not BpcCity Is Nothing Then .BpcCity = QSSHPNET.VBStrToHPStr(BpcCity.PadRight(18), 18) Else .BpcCity = QSSHPNET.VBStrToHPStr(Space(18), 18)
                        If Not BpcState Is Nothing Then .BpcState = QSSHPNET.VBStrToHPStr(BpcState.PadRight(2), 2) Else .BpcState = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not BpcZipCode Is Nothing Then .BpcZipCode = QSSHPNET.VBStrToHPStr(BpcZipCode.PadRight(10), 10) Else .BpcZipCode = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        ' Dates in this layout go through VBDateToHPUnsignedNum, while the HP
                        ' branch uses VBDateToCOMP for the same three date fields.
                        .BpcDateStart = QSSHPNET.VBDateToHPUnsignedNum(BpcDateStart)
                        .BpcDateEnd = QSSHPNET.VBDateToHPUnsignedNum(BpcDateEnd)
                        If Not BpcSection125 Is Nothing Then .BpcSection125 = QSSHPNET.VBStrToHPStr(BpcSection125.PadRight(2), 2) Else .BpcSection125 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not BpcPlanType Is Nothing Then .BpcPlanType = QSSHPNET.VBStrToHPStr(BpcPlanType.PadRight(2), 2) Else .BpcPlanType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not BpcRfuFlag3 Is Nothing Then .BpcRfuFlag3 = QSSHPNET.VBStrToHPStr(BpcRfuFlag3.PadRight(2), 2) Else .BpcRfuFlag3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not BpcRfuFlag4 Is Nothing Then .BpcRfuFlag4 = QSSHPNET.VBStrToHPStr(BpcRfuFlag4.PadRight(2), 2) Else .BpcRfuFlag4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        .BpcAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BpcAuditDate)
                        ' Audit time is converted with 8 digits and 0 decimals here, against 6
                        ' digits in the HP branch.
                        .BpcAuditTime = QSSHPNET.VarToHPUnsignedNum(BpcAuditTime, 8, 0)
                        ' The audit id is 8 characters wide in this layout but only 4 in the HP
                        ' layout.
                        If Not BpcAuditId Is Nothing Then .BpcAuditId = QSSHPNET.VBStrToHPStr(BpcAuditId.PadRight(8), 8) Else .BpcAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not BpcDftLevel Is Nothing Then .BpcDftLevel = QSSHPNET.VBStrToHPStr(BpcDftLevel.PadRight(4), 4) Else .BpcDftLevel = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not BpcVeNo Is Nothing Then .BpcVeNo = QSSHPNET.VBStrToHPStr(BpcVeNo.PadRight(6), 6) Else .BpcVeNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If Not BpcVdNo Is Nothing Then .BpcVdNo = QSSHPNET.VBStrToHPStr(BpcVdNo.PadRight(4), 4) Else .BpcVdNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not BpcBillingBasis Is Nothing Then .BpcBillingBasis = QSSHPNET.VBStrToHPStr(BpcBillingBasis.PadRight(2), 2) Else .BpcBillingBasis = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' The benefit amounts and increment use 7 digits with 0 decimals in both
                        ' layouts, but each layout uses a different conversion helper.
                        .BpcMinBenefit = QSSHPNET.VarToHPUnsignedNum(BpcMinBenefit, 7, 0)
                        .BpcMaxBenefit = QSSHPNET.VarToHPUnsignedNum(BpcMaxBenefit, 7, 0)
                        If Not BpcMaxBenMulti Is Nothing Then .BpcMaxBenMulti = QSSHPNET.VBStrToHPStr(BpcMaxBenMulti.PadRight(2), 2) Else .BpcMaxBenMulti = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        .BpcIncrement = QSSHPNET.VarToHPUnsignedNum(BpcIncrement, 7, 0)
                    End With
                    'Instantiate QDBI formatted reponse variable
                    AsString = sQDBIInt.AsString
                Catch ex As System.Exception
                    ' The modal message box blocks until the user closes it, and only then does
                    ' the exception below get thrown. Code running without a user interface would
                    ' stop here.
                    MsgBox("Error in public AsString.  Class>BENMGT and structure>M_PLAN_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception carries the original message and stack trace only as text
                    ' inside its message, and no inner exception is set. Callers therefore cannot
                    ' catch by the original exception type.
                    Throw New System.ApplicationException("Error in public AsString.  Class>BENMGT and structure>M_PLAN_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else 'Call for instantiation of HP formatted data
                ' This branch handles every format name other than "QDBI" and loads sHPInt instead
                ' of sQDBIInt.
                Try
                    'Load variables to structure
                    With sHPInt
                        'Start moving variables to the structure
                        If Not BpcDist Is Nothing Then .BpcDist = QSSHPNET.VBStrToHPStr(BpcDist.PadRight(2), 2) Else .BpcDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' The same padding rule applies as in the QDBI branch. Here the preceding
                        ' BpcDist is two characters wide and uses VBStrToHPStr rather than
                        ' InflateString.
                        If Not BpcPlan Is Nothing Then .BpcPlan = QSSHPNET.VBStrToHPStr(BpcPlan.PadRight(4), 4) Else .BpcPlan = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not BpcName Is Nothing Then .BpcName = QSSHPNET.VBStrToHPStr(BpcName.PadRight(30), 30) Else .BpcName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not BpcNameAbbr Is Nothing Then .BpcNameAbbr = QSSHPNET.VBStrToHPStr(BpcNameAbbr.PadRight(8), 8) Else .BpcNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not BpcPayeeName Is Nothing Then .BpcPayeeName = QSSHPNET.VBStrToHPStr(BpcPayeeName.PadRight(30), 30) Else .BpcPayeeName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not BpcAddr1 Is Nothing Then .BpcAddr1 = QSSHPNET.VBStrToHPStr(BpcAddr1.PadRight(30), 30) Else .BpcAddr1 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not BpcAddr2 Is Nothing Then .BpcAddr2 = QSSHPNET.VBStrToHPStr(BpcAddr2.PadRight(30), 30) Else .BpcAddr2 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not BpcAddr3 Is Nothing Then .BpcAddr3 = QSSHPNET.VBStrToHPStr(BpcAddr3.PadRight(30), 30) Else .BpcAddr3 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not BpcCity Is Nothing Then .BpcCity = QSSHPNET.VBStrToHPStr(BpcCity.PadRight(18), 18) Else .BpcCity = QSSHPNET.VBStrToHPStr(Space(18), 18)
                        If Not BpcState Is Nothing Then .BpcState = QSSHPNET.VBStrToHPStr(BpcState.PadRight(2), 2) Else .BpcState = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not BpcZipCode Is Nothing Then .BpcZipCode = QSSHPNET.VBStrToHPStr(BpcZipCode.PadRight(10), 10) Else .BpcZipCode = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        ' The start, end and audit dates use VBDateToCOMP in this layout instead
                        ' of VBDateToHPUnsignedNum.
                        .BpcDateStart = QSSHPNET.VBDateToCOMP(BpcDateStart)
                        .BpcDateEnd = QSSHPNET.VBDateToCOMP(BpcDateEnd)
                        If Not BpcSection125 Is Nothing Then .BpcSection125 = QSSHPNET.VBStrToHPStr(BpcSection125.PadRight(2), 2) Else .BpcSection125 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not BpcPlanType Is Nothing Then .BpcPlanType = QSSHPNET.VBStrToHPStr(BpcPlanType.PadRight(2), 2) Else .BpcPlanType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not BpcRfuFlag3 Is Nothing Then .BpcRfuFlag3 = QSSHPNET.VBStrToHPStr(BpcRfuFlag3.PadRight(2), 2) Else .BpcRfuFlag3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not BpcRfuFlag4 Is Nothing Then .BpcRfuFlag4 = QSSHPNET.VBStrToHPStr(BpcRfuFlag4.PadRight(2), 2) Else .BpcRfuFlag4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        .BpcAuditDate = QSSHPNET.VBDateToCOMP(BpcAuditDate)
                        ' Audit time uses 6 digits here, two fewer than the 8 used by the QDBI
                        ' layout.
                        .BpcAuditTime = QSSHPNET.VarToCOMP(BpcAuditTime, 6, 0)
                        ' This layout allows 4 characters for the audit id, so "ABCD" fits
                        ' exactly, and a shorter id is space-padded to 4.
                        If Not BpcAuditId Is Nothing Then .BpcAuditId = QSSHPNET.VBStrToHPStr(BpcAuditId.PadRight(4), 4) Else .BpcAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not BpcDftLevel Is Nothing Then .BpcDftLevel = QSSHPNET.VBStrToHPStr(BpcDftLevel.PadRight(4), 4) Else .BpcDftLevel = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' BpcVeDist exists only in this layout. The QDBI branch never reads it.
                        If Not BpcVeDist Is Nothing Then .BpcVeDist = QSSHPNET.VBStrToHPStr(BpcVeDist.PadRight(2), 2) Else .BpcVeDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not BpcVeNo Is Nothing Then .BpcVeNo = QSSHPNET.VBStrToHPStr(BpcVeNo.PadRight(6), 6) Else .BpcVeNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If Not BpcVdNo Is Nothing Then .BpcVdNo = QSSHPNET.VBStrToHPStr(BpcVdNo.PadRight(4), 4) Else .BpcVdNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not BpcBillingBasis Is Nothing Then .BpcBillingBasis = QSSHPNET.VBStrToHPStr(BpcBillingBasis.PadRight(2), 2) Else .BpcBillingBasis = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' Minimum, maximum and increment amounts go through VarToCOMP3 here, with
                        ' the same 7 digits and 0 decimals as the QDBI branch.
                        .BpcMinBenefit = QSSHPNET.VarToCOMP3(BpcMinBenefit, 7, 0)
                        .BpcMaxBenefit = QSSHPNET.VarToCOMP3(BpcMaxBenefit, 7, 0)
                        If Not BpcMaxBenMulti Is Nothing Then .BpcMaxBenMulti = QSSHPNET.VBStrToHPStr(BpcMaxBenMulti.PadRight(2), 2) Else .BpcMaxBenMulti = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        .BpcIncrement = QSSHPNET.VarToCOMP3(BpcIncrement, 7, 0)
                        ' BpcRfu is written only by this branch as a 50-character field, and is
                        ' all spaces when Nothing.
                        If Not BpcRfu Is Nothing Then .BpcRfu = QSSHPNET.VBStrToHPStr(BpcRfu.PadRight(50), 50) Else .BpcRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                    End With
                    'Instantiate HP formatted reponse variable
                    AsString = sHPInt.AsString
                Catch ex As System.Exception
                    ' This handler behaves the same as the QDBI branch's: it shows a blocking
                    ' message box first, then throws.
                    MsgBox("Error in public AsString.  Class>BENMGT and structure>M_PLAN_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The rethrown exception text is identical to the QDBI branch's, so the
                    ' message alone does not show which layout failed.
                    Throw New System.ApplicationException("Error in public AsString.  Class>BENMGT and structure>M_PLAN_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

    End Structure

End Class
