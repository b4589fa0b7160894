Partial Public Class GLDSYS
    Partial Public Structure M_REQ_USER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' This implements IMasterfileRetriever.AsString. It encodes every field into the layout
        ''' named by DataFormatString and returns that buffer's AsString. On any failure it shows a
        ''' message box and throws an ApplicationException.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String _
                Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The match ignores case and surrounding spaces, so " qdbi " selects the QDBI layout.
            ' Every other value, including an empty string or Nothing, falls to Case Else and gets
            ' the HP layout.
            Select Case Trim(UCase(DataFormatString))
                ' The format name is trimmed and upper-cased before this exact comparison, so
                ' "qdbi" and " QDBI" select this branch, while "QDBI2" or "Q DBI" do not match and
                ' fall to the HP layout below.
                Case "QDBI"
                    ' The Try covers only the field encoding. If a helper throws partway through,
                    ' the fields already assigned in sQDBIInt hold this call's values. The fields
                    ' not yet reached keep whatever they held before, and control goes straight to
                    ' the Catch.
                    Try
                        ' Inside this With block, a name with a leading dot is a field of sQDBIInt
                        ' being written. The same name without the dot reads this structure's own
                        ' member, so every line copies one member of M_REQ_USER into its twin in
                        ' the QDBI buffer.
                        With sQDBIInt
                            ' The check looks only for Nothing. An empty string passes it, and
                            ' PadRight(3) turns "" into three spaces, which is the same text the
                            ' Else branch builds. "AB" becomes "AB " before it goes to
                            ' InflateString.
                            If RqusDiUser IsNot Nothing Then
                                ' This is the only string field sent through InflateString with a
                                ' "0" fill instead of through VBStrToHPStr. A Nothing value still
                                ' goes in as three spaces, not as zeros.
                                .RqusDiUser = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(RqusDiUser.PadRight(3), 3, "0", False)
                            Else
                                ' The width 3, the "0" fill and the False flag match the other
                                ' branch exactly, so the only thing that differs between the two
                                ' calls is the input text.
                                .RqusDiUser = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            ' Every string member is tested for Nothing before PadRight is called,
                            ' because calling PadRight on Nothing raises a NullReferenceException.
                            ' That exception would end in the message box and ApplicationException
                            ' below instead of an encoded record.
                            If RqusUser IsNot Nothing Then
                                ' PadRight(16) fills a short value with trailing spaces but leaves
                                ' a longer one uncut, so a longer value reaches VBStrToHPStr at
                                ' full length. Every string field below follows this pattern with
                                ' its own width.
                                .RqusUser = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusUser.PadRight(16), 16)
                            Else
                                ' A Nothing field is written as spaces of the full width, so the
                                ' field still takes up its place in the layout.
                                .RqusUser = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            ' RqusName takes 30 characters in both layouts. "Bob" is padded with
                            ' 27 trailing spaces to make 30 characters before it is encoded.
                            If RqusName IsNot Nothing Then
                                .RqusName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusName.PadRight(30), 30)
                            Else
                                ' Thirty spaces give a Nothing name the same width as a padded
                                ' real name, so the fields after it keep their positions.
                                .RqusName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' The flag fields are one character wide. PadRight(1) changes only an
                            ' empty string, turning "" into " ", and leaves a single letter such
                            ' as "Y" as it is.
                            If RqusNotifyMethod IsNot Nothing Then
                                ' A flag longer than one character, such as "YES", is not cut by
                                ' PadRight(1) and reaches VBStrToHPStr at its full length.
                                .RqusNotifyMethod = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusNotifyMethod.PadRight(1), 1)
                            Else
                                .RqusNotifyMethod = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' RqusAbsent, RqusAbsentNotify, RqusRoutingEnabled, RqusChangeReq,
                            ' RqusDeleteReq, RqusQueueLegend and RqusNotifyStatus all follow the
                            ' same one-character pattern, and they come in the same order in the
                            ' HP branch.
                            If RqusAbsent IsNot Nothing Then
                                .RqusAbsent = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusAbsent.PadRight(1), 1)
                            Else
                                .RqusAbsent = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' As with the other flags, Nothing and "" produce the same single
                            ' space here.
                            If RqusAbsentNotify IsNot Nothing Then
                                .RqusAbsentNotify = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusAbsentNotify.PadRight(1), 1)
                            Else
                                .RqusAbsentNotify = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The routing flag is encoded like every other one-character flag;
                            ' only the member name differs.
                            If RqusRoutingEnabled IsNot Nothing Then
                                .RqusRoutingEnabled = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusRoutingEnabled.PadRight(1), 1)
                            Else
                                .RqusRoutingEnabled = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' RqusChangeReq and RqusDeleteReq are written one after the other, in
                            ' the same order as in the HP branch.
                            If RqusChangeReq IsNot Nothing Then
                                .RqusChangeReq = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusChangeReq.PadRight(1), 1)
                            Else
                                .RqusChangeReq = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusDeleteReq IsNot Nothing Then
                                .RqusDeleteReq = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusDeleteReq.PadRight(1), 1)
                            Else
                                .RqusDeleteReq = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' RqusQueueLegend uses the same one-character width in both layouts.
                            If RqusQueueLegend IsNot Nothing Then
                                .RqusQueueLegend = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusQueueLegend.PadRight(1), 1)
                            Else
                                .RqusQueueLegend = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' RqusNotifyStatus is the last of the one-character flags before the
                            ' 50-character notify address.
                            If RqusNotifyStatus IsNot Nothing Then
                                .RqusNotifyStatus = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusNotifyStatus.PadRight(1), 1)
                            Else
                                .RqusNotifyStatus = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' RqusNotifyAddress is 50 characters wide in both layouts. It and
                            ' RqusRfu are the widest string fields in this branch.
                            If RqusNotifyAddress IsNot Nothing Then
                                .RqusNotifyAddress = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusNotifyAddress.PadRight(50), 50)
                            Else
                                ' Fifty spaces keep a missing address at full width, so
                                ' RqusAbsenceEndDate and the fields after it stay in place.
                                .RqusNotifyAddress = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            ' Date is a value type and is never Nothing, so this field is always
                            ' encoded. An unset field carries Date's default value into
                            ' VBDateToHPUnsignedNum.
                            .RqusAbsenceEndDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(RqusAbsenceEndDate)
                            ' RqusMaintainUsers, Groups, Queues, Nodes, Rules and Routes are six
                            ' one-character flags. They are written in the same order and with the
                            ' same width in both branches.
                            If RqusMaintainUsers IsNot Nothing Then
                                .RqusMaintainUsers = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusMaintainUsers.PadRight(1), 1)
                            Else
                                .RqusMaintainUsers = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' RqusMaintainGroups follows the same rule, so Nothing and "" both
                            ' become one space.
                            If RqusMaintainGroups IsNot Nothing Then
                                .RqusMaintainGroups = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusMaintainGroups.PadRight(1), 1)
                            Else
                                .RqusMaintainGroups = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusMaintainQueues IsNot Nothing Then
                                .RqusMaintainQueues = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusMaintainQueues.PadRight(1), 1)
                            Else
                                .RqusMaintainQueues = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' RqusMaintainNodes is encoded exactly like the other Maintain flags.
                            If RqusMaintainNodes IsNot Nothing Then
                                .RqusMaintainNodes = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusMaintainNodes.PadRight(1), 1)
                            Else
                                .RqusMaintainNodes = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusMaintainRules IsNot Nothing Then
                                .RqusMaintainRules = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusMaintainRules.PadRight(1), 1)
                            Else
                                .RqusMaintainRules = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' RqusMaintainRoutes is the last of the six Maintain flags, and
                            ' RqusSecurityRfu follows it.
                            If RqusMaintainRoutes IsNot Nothing Then
                                .RqusMaintainRoutes = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusMaintainRoutes.PadRight(1), 1)
                            Else
                                .RqusMaintainRoutes = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' RqusSecurityRfu is three characters wide in both layouts, unlike
                            ' RqusDiUser and RqusRfu, whose widths differ between the branches.
                            If RqusSecurityRfu IsNot Nothing Then
                                .RqusSecurityRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusSecurityRfu.PadRight(3), 3)
                            Else
                                .RqusSecurityRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(3), 3)
                            End If
                            ' RqusSuperUser and RqusChgLog are one-character flags that are
                            ' encoded like the others.
                            If RqusSuperUser IsNot Nothing Then
                                .RqusSuperUser = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusSuperUser.PadRight(1), 1)
                            Else
                                .RqusSuperUser = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusChgLog IsNot Nothing Then
                                .RqusChgLog = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusChgLog.PadRight(1), 1)
                            Else
                                .RqusChgLog = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' RqusRfu takes 50 characters in this layout and 49 in HP, so the same
                            ' value is padded to a different width depending on the branch.
                            If RqusRfu IsNot Nothing Then
                                .RqusRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusRfu.PadRight(50), 50)
                            Else
                                ' Fifty spaces fill the field when RqusRfu is Nothing, which
                                ' matches the padded width of a short value.
                                .RqusRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            ' This is the same encoder that RqusAbsenceEndDate uses in this
                            ' branch, so both dates in a QDBI record are written the same way.
                            .RqusAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(RqusAuditDate)
                            ' RqusAuditTime is an Integer and cannot be Nothing. Both branches
                            ' pass the same 8, 0 arguments; only the encoder differs, with
                            ' VarToCOMP used for HP.
                            .RqusAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(RqusAuditTime, 8, 0)
                            ' RqusAuditId is eight characters here. It is the last field assigned
                            ' before the buffer is read, so an error on it still leaves every
                            ' earlier field already written.
                            If RqusAuditId IsNot Nothing Then
                                ' An id such as "ADM" is padded with five spaces to fill the eight
                                ' characters.
                                .RqusAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusAuditId.PadRight(8), 8)
                            Else
                                ' Eight spaces give a Nothing id the full QDBI width.
                                .RqusAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                        End With
                        ' The result is read from the Shared QDBI buffer that the With block just
                        ' filled.
                        Return sQDBIInt.AsString
                    Catch objException As Exception
                        ' MsgBox is modal, so the exception below is thrown only after the user
                        ' dismisses the box.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>" & "M_REQ_USER.  message>" & objException.Message.ToString & "<stacktrace>" & objException.StackTrace.ToString)
                        ' The new exception carries the original message and stack trace as text
                        ' only. The original is not set as InnerException, so callers cannot catch
                        ' by its type.
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>" & "M_REQ_USER.  message>" & objException.Message.ToString & "<stacktrace>" & objException.StackTrace.ToString)
                    End Try
                ' Any format name other than QDBI selects the HP layout.
                Case Else
                    ' The HP Try mirrors the QDBI one. Any exception skips the Return below, so a
                    ' caller never receives a string from a partly filled buffer.
                    Try
                        ' sHPInt is a separate target from sQDBIInt. A single call fills only one
                        ' of them, and the other keeps whatever an earlier call left in it.
                        With sHPInt
                            ' A three-character value that fits the QDBI field exactly, such as
                            ' "ABC", stays three characters here because PadRight(2) never
                            ' shortens it.
                            If RqusDiUser IsNot Nothing Then
                                ' HP uses two characters here, against three in the QDBI branch.
                                ' It is encoded with VBStrToHPStr rather than InflateString.
                                .RqusDiUser = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusDiUser.PadRight(2), 2)
                            Else
                                ' Two spaces match the HP width, against the three-character fill
                                ' that a Nothing value gets in the QDBI branch.
                                .RqusDiUser = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' RqusUser keeps the 16-character width it has in the QDBI layout.
                            If RqusUser IsNot Nothing Then
                                .RqusUser = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusUser.PadRight(16), 16)
                            Else
                                .RqusUser = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            ' RqusName is 30 characters, the same as in QDBI.
                            If RqusName IsNot Nothing Then
                                .RqusName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusName.PadRight(30), 30)
                            Else
                                .RqusName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' From here the one-character flags repeat the QDBI pattern in the
                            ' same order.
                            If RqusNotifyMethod IsNot Nothing Then
                                .RqusNotifyMethod = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusNotifyMethod.PadRight(1), 1)
                            Else
                                .RqusNotifyMethod = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusAbsent IsNot Nothing Then
                                .RqusAbsent = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusAbsent.PadRight(1), 1)
                            Else
                                .RqusAbsent = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusAbsentNotify IsNot Nothing Then
                                .RqusAbsentNotify = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusAbsentNotify.PadRight(1), 1)
                            Else
                                .RqusAbsentNotify = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusRoutingEnabled IsNot Nothing Then
                                .RqusRoutingEnabled = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusRoutingEnabled.PadRight(1), 1)
                            Else
                                .RqusRoutingEnabled = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' RqusChangeReq and RqusDeleteReq keep their one-character width and
                            ' their order.
                            If RqusChangeReq IsNot Nothing Then
                                .RqusChangeReq = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusChangeReq.PadRight(1), 1)
                            Else
                                .RqusChangeReq = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusDeleteReq IsNot Nothing Then
                                .RqusDeleteReq = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusDeleteReq.PadRight(1), 1)
                            Else
                                .RqusDeleteReq = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusQueueLegend IsNot Nothing Then
                                .RqusQueueLegend = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusQueueLegend.PadRight(1), 1)
                            Else
                                .RqusQueueLegend = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusNotifyStatus IsNot Nothing Then
                                .RqusNotifyStatus = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusNotifyStatus.PadRight(1), 1)
                            Else
                                .RqusNotifyStatus = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The notify address is 50 characters in both layouts, so an address
                            ' cannot be padded differently depending on the format.
                            If RqusNotifyAddress IsNot Nothing Then
                                .RqusNotifyAddress = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusNotifyAddress.PadRight(50), 50)
                            Else
                                .RqusNotifyAddress = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            ' This is the same Date field as in the QDBI branch, but it goes
                            ' through VBDateToCOMP instead of VBDateToHPUnsignedNum.
                            .RqusAbsenceEndDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(RqusAbsenceEndDate)
                            ' The six Maintain flags come next, as in the QDBI branch.
                            If RqusMaintainUsers IsNot Nothing Then
                                .RqusMaintainUsers = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusMaintainUsers.PadRight(1), 1)
                            Else
                                .RqusMaintainUsers = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusMaintainGroups IsNot Nothing Then
                                .RqusMaintainGroups = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusMaintainGroups.PadRight(1), 1)
                            Else
                                .RqusMaintainGroups = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusMaintainQueues IsNot Nothing Then
                                .RqusMaintainQueues = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusMaintainQueues.PadRight(1), 1)
                            Else
                                .RqusMaintainQueues = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusMaintainNodes IsNot Nothing Then
                                .RqusMaintainNodes = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusMaintainNodes.PadRight(1), 1)
                            Else
                                .RqusMaintainNodes = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusMaintainRules IsNot Nothing Then
                                .RqusMaintainRules = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusMaintainRules.PadRight(1), 1)
                            Else
                                .RqusMaintainRules = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusMaintainRoutes IsNot Nothing Then
                                .RqusMaintainRoutes = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusMaintainRoutes.PadRight(1), 1)
                            Else
                                .RqusMaintainRoutes = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' RqusSecurityRfu has the same three-character width as in QDBI.
                            If RqusSecurityRfu IsNot Nothing Then
                                .RqusSecurityRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusSecurityRfu.PadRight(3), 3)
                            Else
                                .RqusSecurityRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(3), 3)
                            End If
                            ' RqusSuperUser and RqusChgLog remain one character each.
                            If RqusSuperUser IsNot Nothing Then
                                .RqusSuperUser = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusSuperUser.PadRight(1), 1)
                            Else
                                .RqusSuperUser = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusChgLog IsNot Nothing Then
                                .RqusChgLog = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusChgLog.PadRight(1), 1)
                            Else
                                .RqusChgLog = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqusRfu IsNot Nothing Then
                                ' HP reserves 49 characters here, against 50 in QDBI. RqusDiUser
                                ' (2 against 3) and RqusAuditId (4 against 8) also differ, so the
                                ' two layouts do not match field by field. Check both branches
                                ' when changing a width.
                                .RqusRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusRfu.PadRight(49), 49)
                            Else
                                ' Forty-nine spaces fill the shorter HP version of the field when
                                ' RqusRfu is Nothing.
                                .RqusRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(49), 49)
                            End If
                            ' The audit date follows the same rule as RqusAbsenceEndDate: it is
                            ' always encoded, and an unset value arrives as Date's default.
                            .RqusAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(RqusAuditDate)
                            ' The audit time is written between the audit date and the audit id,
                            ' the same order as in the QDBI branch. Only the encoders differ.
                            .RqusAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(RqusAuditTime, 8, 0)
                            If RqusAuditId IsNot Nothing Then
                                ' HP holds only four characters here, against eight in QDBI.
                                ' PadRight never shortens, so an id of five to eight characters
                                ' reaches VBStrToHPStr longer than the width passed to it.
                                .RqusAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqusAuditId.PadRight(4), 4)
                            Else
                                ' Four spaces fill the HP width exactly, whereas a non-Nothing id
                                ' can reach the encoder longer than four characters.
                                .RqusAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                        End With
                        ' The string is read only after every HP field has been assigned, so on
                        ' success it reflects this call's values for each field.
                        Return sHPInt.AsString
                    Catch objException As Exception
                        ' The HP branch handles errors the same way: a modal box first, then an
                        ' ApplicationException holding only the text of the original.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>" & "M_REQ_USER.  message>" & objException.Message.ToString & "<stacktrace>" & objException.StackTrace.ToString)
                        ' The thrown text names AsString, GLDSYS and M_REQ_USER and repeats the
                        ' original message and stack trace, which is the same text the message box
                        ' showed.
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>" & "M_REQ_USER.  message>" & objException.Message.ToString & "<stacktrace>" & objException.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure
End Class
