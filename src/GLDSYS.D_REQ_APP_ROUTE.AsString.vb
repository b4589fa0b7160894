Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Data.SqlClient

Partial Public Class GLDSYS

#Region " GLDS Master file access "

    Partial Public Structure D_REQ_APP_ROUTE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        'converts to string based on format specified 
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Builds one fixed-width record from this structure's members, in either the QDBI
            ' layout or the native HP layout. Each string member is padded to its field width and
            ' then converted. A missing string becomes blanks of that width, so every field gets a
            ' value on every call.
            Dim result As String
            ' The format is trimmed and upper-cased before the test, so " qdbi " also selects the
            ' QDBI layout. Every other value, including an empty string or a misspelling, falls
            ' through to the native HP layout instead of failing.
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    'fill structure to be passed from class to structure which eventually goes across wire to HP3000
                    With sQDBIInt                       'create reference to structure to clean up syntax of update
                        ' In the QDBI layout this field is 3 wide and goes through InflateString
                        ' with "0" and False. The native layout makes the same member 2 wide
                        ' through VBStrToHPStr, so one value can come out differently in the two
                        ' layouts.
                        If Not RqarRefDist Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarRefDist = InflateString(RqarRefDist.PadRight(3), 3, "0", False)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarRefDist = InflateString(Space(3), 3, "0", False)
                        End If
                        ' The QDBI year is 4 wide and converted by VBStrToQDBIYear with "XXXX".
                        ' The native layout gives the same member a 2-wide plain string field, so
                        ' a 4-character value that fits here is handed to a 2-wide field there.
                        If Not RqarPrRefYear Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarPrRefYear = VBStrToQDBIYear(RqarPrRefYear.PadRight(4), "XXXX")
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarPrRefYear = VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        ' PadRight only lengthens. "AB".PadRight(6) gives "AB" plus 4 blanks, but
                        ' a 9-character value stays 9 characters, so any cut to width is left to
                        ' VBStrToHPStr. An empty string pads to the same 6 blanks as Space(6), so
                        ' Nothing and "" produce identical output.
                        If Not RqarPrRefNo Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarPrRefNo = VBStrToHPStr(RqarPrRefNo.PadRight(6), 6)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarPrRefNo = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not RqarSeries Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarSeries = VBStrToHPStr(RqarSeries.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarSeries = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarSeq Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarSeq = VBStrToHPStr(RqarSeq.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarSeq = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarSuffix Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarSuffix = VBStrToHPStr(RqarSuffix.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarSuffix = VBStrToHPStr(Space(2), 2)
                        End If
                        ' The queue is 12 wide in both layouts. The native layout also sets a
                        ' separate 2-wide RqarDiQueue just before it, which the QDBI layout never
                        ' writes.
                        If Not RqarQueue Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarQueue = VBStrToHPStr(RqarQueue.PadRight(12), 12)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarQueue = VBStrToHPStr(Space(12), 12)
                        End If
                        ' For a one-character flag, an empty or missing value becomes a single
                        ' blank. A blank flag and an unset flag therefore look the same in the
                        ' record.
                        If Not RqarReferred Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarReferred = VBStrToHPStr(RqarReferred.PadRight(1), 1)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarReferred = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not RqarReferredRfu Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarReferredRfu = VBStrToHPStr(RqarReferredRfu.PadRight(1), 1)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarReferredRfu = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not RqarRefQueue Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarRefQueue = VBStrToHPStr(RqarRefQueue.PadRight(12), 12)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarRefQueue = VBStrToHPStr(Space(12), 12)
                        End If
                        If Not RqarStatus Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarStatus = VBStrToHPStr(RqarStatus.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarStatus = VBStrToHPStr(Space(2), 2)
                        End If
                        ' Dates are not checked for Nothing the way the strings are. The value
                        ' goes straight to VBDateToHPUnsignedNum here and to VBDateToCOMP in the
                        ' native layout, so the two layouts encode the same date through different
                        ' converters.
                        .RqarDate = VBDateToHPUnsignedNum(RqarDate)
                        If Not RqarUser Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarUser = VBStrToHPStr(RqarUser.PadRight(16), 16)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarUser = VBStrToHPStr(Space(16), 16)
                        End If
                        If Not RqarPoAssign Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarPoAssign = VBStrToHPStr(RqarPoAssign.PadRight(1), 1)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarPoAssign = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not RqarMiscFlagRfu Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarMiscFlagRfu = VBStrToHPStr(RqarMiscFlagRfu.PadRight(5), 5)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarMiscFlagRfu = VBStrToHPStr(Space(5), 5)
                        End If
                        If Not RqarRefSeq Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarRefSeq = VBStrToHPStr(RqarRefSeq.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarRefSeq = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarRule Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarRule = VBStrToHPStr(RqarRule.PadRight(12), 12)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarRule = VBStrToHPStr(Space(12), 12)
                        End If
                        If Not RqarPoAsnFlag Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarPoAsnFlag = VBStrToHPStr(RqarPoAsnFlag.PadRight(1), 1)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarPoAsnFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not RqarPoAsnNo Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarPoAsnNo = VBStrToHPStr(RqarPoAsnNo.PadRight(6), 6)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarPoAsnNo = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not RqarPoAsnUser Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarPoAsnUser = VBStrToHPStr(RqarPoAsnUser.PadRight(16), 16)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarPoAsnUser = VBStrToHPStr(Space(16), 16)
                        End If
                        If Not RqarRfu Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarRfu = VBStrToHPStr(RqarRfu.PadRight(5), 5)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarRfu = VBStrToHPStr(Space(5), 5)
                        End If
                        .RqarAuditDate = VBDateToHPUnsignedNum(RqarAuditDate)
                        ' The audit time is passed with the same 8 and 0 in both layouts. Only the
                        ' converter differs: VarToHPUnsignedNum here and VarToCOMP in the native
                        ' layout.
                        .RqarAuditTime = VarToHPUnsignedNum(RqarAuditTime, 8, 0)
                        ' The audit id is 8 wide in the QDBI layout but only 4 wide in the native
                        ' layout. An id that fits here may not fit there.
                        If Not RqarAuditId Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarAuditId = VBStrToHPStr(RqarAuditId.PadRight(8), 8)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarAuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        ' result is assigned only after every field above has been converted. If
                        ' any converter fails, control goes to the handler and this line is never
                        ' reached.
                        result = sQDBIInt.AsString
                    End With
                Catch e As Exception
                    ' MsgBox is modal, so the exception is not raised until the dialog is
                    ' dismissed. When no one is at the screen, the call waits here.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>" & _
                                        "D_REQ_APP_ROUTE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    ' The caught exception is not attached as InnerException. Its message and
                    ' stack trace survive only inside this text, and callers see an
                    ' ApplicationException whatever the original type was.
                    Throw New ApplicationException("Error in public AsString." & _
                            "  Class>GLDSYS and structure>" & _
                            "D_REQ_APP_ROUTE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                ' The native layout writes members that the QDBI layout never touches:
                ' RqarRefZero, RqarDiNo, RqarYrNo, RqarPrNo, RqarZero, RqarDiQueue, RqarDiRefQ,
                ' RqarDiUser and RqarDiRule. Setting them has no effect on QDBI output.
                Try
                    'fill structure to be passed from class to structure which eventually goes across wire to HP3000
                    With sHPInt                       'create reference to structure to clean up syntax of update
                        ' Here RefDist is 2 wide as a plain string. The QDBI layout makes it 3
                        ' wide through InflateString.
                        If Not RqarRefDist Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarRefDist = VBStrToHPStr(RqarRefDist.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarRefDist = VBStrToHPStr(Space(2), 2)
                        End If
                        ' The year is 2 wide here against 4 in the QDBI layout, and it skips the
                        ' VBStrToQDBIYear conversion. A value like "AB" becomes exactly 2
                        ' characters with no padding added.
                        If Not RqarPrRefYear Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarPrRefYear = VBStrToHPStr(RqarPrRefYear.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarPrRefYear = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarPrRefNo Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarPrRefNo = VBStrToHPStr(RqarPrRefNo.PadRight(6), 6)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarPrRefNo = VBStrToHPStr(Space(6), 6)
                        End If
                        ' RqarRefZero, RqarDiNo, RqarYrNo, RqarPrNo and RqarZero exist only in
                        ' this layout. Each is filled from its own member, not derived from
                        ' RqarRefDist, RqarPrRefYear or RqarPrRefNo.
                        If Not RqarRefZero Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarRefZero = VBStrToHPStr(RqarRefZero.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarRefZero = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarDiNo Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarDiNo = VBStrToHPStr(RqarDiNo.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarDiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarYrNo Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarYrNo = VBStrToHPStr(RqarYrNo.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarYrNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarPrNo Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarPrNo = VBStrToHPStr(RqarPrNo.PadRight(6), 6)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarPrNo = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not RqarZero Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarZero = VBStrToHPStr(RqarZero.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarZero = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarSeries Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarSeries = VBStrToHPStr(RqarSeries.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarSeries = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarSeq Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarSeq = VBStrToHPStr(RqarSeq.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarSeq = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarSuffix Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarSuffix = VBStrToHPStr(RqarSuffix.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarSuffix = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarDiQueue Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarDiQueue = VBStrToHPStr(RqarDiQueue.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarDiQueue = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarQueue Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarQueue = VBStrToHPStr(RqarQueue.PadRight(12), 12)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarQueue = VBStrToHPStr(Space(12), 12)
                        End If
                        If Not RqarReferred Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarReferred = VBStrToHPStr(RqarReferred.PadRight(1), 1)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarReferred = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not RqarReferredRfu Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarReferredRfu = VBStrToHPStr(RqarReferredRfu.PadRight(1), 1)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarReferredRfu = VBStrToHPStr(Space(1), 1)
                        End If
                        ' RqarDiRefQ is a separate 2-wide member set just before the 12-wide
                        ' RqarRefQueue. Filling one does not fill the other.
                        If Not RqarDiRefQ Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarDiRefQ = VBStrToHPStr(RqarDiRefQ.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarDiRefQ = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarRefQueue Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarRefQueue = VBStrToHPStr(RqarRefQueue.PadRight(12), 12)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarRefQueue = VBStrToHPStr(Space(12), 12)
                        End If
                        If Not RqarStatus Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarStatus = VBStrToHPStr(RqarStatus.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarStatus = VBStrToHPStr(Space(2), 2)
                        End If
                        ' The same RqarDate member is encoded with VBDateToCOMP in this layout,
                        ' instead of VBDateToHPUnsignedNum as in the QDBI layout.
                        .RqarDate = VBDateToCOMP(RqarDate)
                        ' RqarDiUser is 2 wide and exists only in this layout. The 16-wide
                        ' RqarUser after it is shared with the QDBI layout.
                        If Not RqarDiUser Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarDiUser = VBStrToHPStr(RqarDiUser.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarDiUser = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarUser Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarUser = VBStrToHPStr(RqarUser.PadRight(16), 16)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarUser = VBStrToHPStr(Space(16), 16)
                        End If
                        If Not RqarPoAssign Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarPoAssign = VBStrToHPStr(RqarPoAssign.PadRight(1), 1)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarPoAssign = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not RqarMiscFlagRfu Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarMiscFlagRfu = VBStrToHPStr(RqarMiscFlagRfu.PadRight(5), 5)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarMiscFlagRfu = VBStrToHPStr(Space(5), 5)
                        End If
                        If Not RqarRefSeq Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarRefSeq = VBStrToHPStr(RqarRefSeq.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarRefSeq = VBStrToHPStr(Space(2), 2)
                        End If
                        ' RqarDiRule is 2 wide and exists only in this layout. The 12-wide
                        ' RqarRule after it has the same width in both layouts.
                        If Not RqarDiRule Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarDiRule = VBStrToHPStr(RqarDiRule.PadRight(2), 2)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarDiRule = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RqarRule Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarRule = VBStrToHPStr(RqarRule.PadRight(12), 12)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarRule = VBStrToHPStr(Space(12), 12)
                        End If
                        If Not RqarPoAsnFlag Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarPoAsnFlag = VBStrToHPStr(RqarPoAsnFlag.PadRight(1), 1)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarPoAsnFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not RqarPoAsnNo Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarPoAsnNo = VBStrToHPStr(RqarPoAsnNo.PadRight(6), 6)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarPoAsnNo = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not RqarPoAsnUser Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarPoAsnUser = VBStrToHPStr(RqarPoAsnUser.PadRight(16), 16)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarPoAsnUser = VBStrToHPStr(Space(16), 16)
                        End If
                        If Not RqarRfu Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarRfu = VBStrToHPStr(RqarRfu.PadRight(5), 5)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarRfu = VBStrToHPStr(Space(5), 5)
                        End If
                        .RqarAuditDate = VBDateToCOMP(RqarAuditDate)
                        ' Same 8 and 0 as the QDBI layout, but converted with VarToCOMP.
                        .RqarAuditTime = VarToCOMP(RqarAuditTime, 8, 0)
                        ' The audit id is 4 wide here against 8 in the QDBI layout.
                        If Not RqarAuditId Is Nothing Then
                            'changes beginning part of data element if it exists
                            .RqarAuditId = VBStrToHPStr(RqarAuditId.PadRight(4), 4)
                        Else
                            'otherwise, makes sure the elements are initialized to something
                            .RqarAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        ' The native record text comes from sHPInt once all fields above are set.
                        ' A failure before this line leaves result unassigned and goes to the
                        ' handler.
                        result = sHPInt.AsString
                    End With
                Catch e As Exception
                    ' This handler uses the same wording as the QDBI branch, so the message alone
                    ' does not show which layout failed.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>" & _
                                        "D_REQ_APP_ROUTE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString." & _
                            "  Class>GLDSYS and structure>" & _
                            "D_REQ_APP_ROUTE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
            ' Both branches either assign result or throw. A returned value is therefore always
            ' the full record for one layout, never a partial one.
            Return result
        End Function

    End Structure

#End Region

End Class
