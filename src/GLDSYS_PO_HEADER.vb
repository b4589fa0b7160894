' Converts a purchase-order header between its in-memory fields and one of two fixed-width text
' layouts, chosen by a format name: "QDBI" selects the sQDBIInt layout and any other name selects
' the sHPInt layout. AsString copies each field, padded to its width, into the matching layout
' field and returns that layout's own string form. FromString does the reverse: the layout parses
' the text, and each piece is converted back into a new PO_HEADER. ObjectToString and
' StringToObject are the IMasterfileRetriever entry points and pass straight through to these two
' methods. Both directions write to the shared sQDBIInt or sHPInt field before producing their
' result.
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

#Region "Public Types"

    Partial Public Structure PO_HEADER
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Serializes the header by filling one of the two layout fields member by member and then
        ''' asking that layout for its string. Each string member is right-padded to a fixed width,
        ''' each date goes through VBDateToHPUnsignedNum, and each counter goes through
        ''' VarToHPUnsignedNum. The format name is upper-cased and trimmed before matching, so "qdbi
        ''' " also selects the QDBI layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            '4     PohxHeaderLen() As Char   That total length of the header and items as they appear in the Items class. PoDeUsed -- Number of items used in this
            '2     PohxDist() As Char        Company code.
            '2     PohxYear() As Char        Last two digits of year, vb year minus 1900
            '6     PohxNo() As Char          Purchase Order Number. Internally sequenced starting with this value.
            '6     PohxDateEnt() As Char     User selected date
            '6     PohxDatePaid() As Char    Changed to PohxDate, VB reserved target
            '6     PohxDate() As Char        PO Date, internally assigned.
            '6     PohxVeNo() As Char        Vendor number is used with Company and Graphic code as a PoDePar& variable.  Vendor number nulls are changed to spaces
            '1    PohxApprovedFlag() As Char - Y or N from users
            '1    PohxEcommerceFlag() As Char - Y or N derived from user checking the "Search Ecommerce Vendors" flag
            '30    PohxDesc() As Char        User entered description of the order
            '6     PohxReqNo() As Char       Requisition number linked from later versions
            '2     PohxVeAddrNo() As Char    Address line number chosen by user during VOM
            '2     PohxType() As Char        F1=EQ, F2=AP, F3 = PO.  Assigned internally, not currently otherwise used, legacy system
            '6     PohxAuditDate() As Char - YYMMDD Date and time of last updates from the audit log
            '4     PohxAuditId() As Char - User Identification
            '8     PohxAuditTime() As Char - HHMMSSTH Time to 1/100th second format
            '50    PohxRfu() As Char        Reserved for future use

            Select Case Trim(UCase(DataFormatString))
                ' QDBI layout: district and year go through their own converters with wider
                ' intermediate widths, and every other member uses the same conversion as the
                ' default branch.
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' The header length is sent with arguments 4 and 0, which match the
                            ' 4-character width listed above.
                            .PohxHeaderLen = VarToHPUnsignedNum(PohxHeaderLen, 4, 0)
                            ' Every string member follows this pattern: a null value becomes
                            ' Space(width), so it is written as blanks rather than failing on
                            ' PadRight. PadRight only lengthens, so a value longer than the width
                            ' reaches the converter at its full length.
                            If PohxDist IsNot Nothing Then
                                ' The district is padded to 3 characters, not the 2 listed above,
                                ' before InflateString gets width 3 and fill "0". For example, "5"
                                ' becomes "5  " before the call. FromString reverses this with
                                ' DeflateString to width 2.
                                .PohxDist = InflateString(PohxDist.PadRight(3), 3, "0", False)
                            Else
                                .PohxDist = InflateString(Space(3), 3, "0", False)
                            End If
                            If PohxYear IsNot Nothing Then
                                ' The year is padded to 4 characters and converted with the "XXXX"
                                ' pattern. FromString reads it back with the two-character "XX"
                                ' pattern.
                                .PohxYear = VBStrToQDBIYear(PohxYear.PadRight(4), "XXXX")
                            Else
                                .PohxYear = VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            If PohxNo IsNot Nothing Then
                                ' For example, PohxNo "123" is sent as "123   " with width 6.
                                .PohxNo = VBStrToHPStr(PohxNo.PadRight(6), 6)
                            Else
                                .PohxNo = VBStrToHPStr(Space(6), 6)
                            End If
                            ' The three dates pass no width and have no null check, so the
                            ' handling of an unset date rests entirely on VBDateToHPUnsignedNum.
                            .PohxDateEnt = VBDateToHPUnsignedNum(PohxDateEnt)
                            .PohxDatePaid = VBDateToHPUnsignedNum(PohxDatePaid)
                            .PohxDate = VBDateToHPUnsignedNum(PohxDate)
                            If PohxVeNo IsNot Nothing Then
                                .PohxVeNo = VBStrToHPStr(PohxVeNo.PadRight(6), 6)
                            Else
                                .PohxVeNo = VBStrToHPStr(Space(6), 6)
                            End If
                            If PohxApprovedFlag IsNot Nothing Then
                                .PohxApprovedFlag = VBStrToHPStr(PohxApprovedFlag.PadRight(1), 1)
                            Else
                                .PohxApprovedFlag = VBStrToHPStr(Space(1), 1)
                            End If
                            If PohxEcommerceFlag IsNot Nothing Then
                                .PohxEcommerceFlag = VBStrToHPStr(PohxEcommerceFlag.PadRight(1), 1)
                            Else
                                .PohxEcommerceFlag = VBStrToHPStr(Space(1), 1)
                            End If
                            If PohxDesc IsNot Nothing Then
                                .PohxDesc = VBStrToHPStr(PohxDesc.PadRight(30), 30)
                            Else
                                .PohxDesc = VBStrToHPStr(Space(30), 30)
                            End If
                            If PohxReqNo IsNot Nothing Then
                                .PohxReqNo = VBStrToHPStr(PohxReqNo.PadRight(6), 6)
                            Else
                                .PohxReqNo = VBStrToHPStr(Space(6), 6)
                            End If
                            If PohxVeAddrNo IsNot Nothing Then
                                .PohxVeAddrNo = VBStrToHPStr(PohxVeAddrNo.PadRight(2), 2)
                            Else
                                .PohxVeAddrNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If PohxType IsNot Nothing Then
                                .PohxType = VBStrToHPStr(PohxType.PadRight(2), 2)
                            Else
                                .PohxType = VBStrToHPStr(Space(2), 2)
                            End If
                            ' The audit date uses the same date conversion as the order dates.
                            .PohxAuditDate = VBDateToHPUnsignedNum(PohxAuditDate)
                            If PohxAuditId IsNot Nothing Then
                                ' In the QDBI layout the audit id is 8 characters wide. The
                                ' default branch uses 4, so changing either width also changes
                                ' that layout's record length.
                                .PohxAuditId = VBStrToHPStr(PohxAuditId.PadRight(8), 8)
                            Else
                                .PohxAuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            ' The audit time uses the arguments 8 and 0, matching the 8-character
                            ' HHMMSSTH width.
                            .PohxAuditTime = VarToHPUnsignedNum(PohxAuditTime, 8, 0)
                            If PohxRfu IsNot Nothing Then
                                .PohxRfu = VBStrToHPStr(PohxRfu.PadRight(50), 50)
                            Else
                                .PohxRfu = VBStrToHPStr(Space(50), 50)
                            End If
                            ' PohxAtiLen and PohxAtiMax are written after PohxRfu even though they
                            ' are not in the layout list above. Each uses the same 4, 0 arguments
                            ' as the header length.
                            .PohxAtiLen = VarToHPUnsignedNum(PohxAtiLen, 4, 0)
                            .PohxAtiMax = VarToHPUnsignedNum(PohxAtiMax, 4, 0)
                        End With

                        ' The returned text comes from the layout's own AsString, and sQDBIInt
                        ' keeps these values after the call.
                        Return sQDBIInt.AsString

                    Catch ex As Exception
                        ' Any conversion failure shows a message box and then throws an
                        ' ApplicationException carrying the same message and stack text. The
                        ' caller still receives an exception, but only after the dialog is closed.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try

                ' Default layout for any other format name, including a blank one. Here district
                ' and year are plain 2-character strings.
                Case Else
                    Try
                        With sHPInt
                            .PohxHeaderLen = VarToHPUnsignedNum(PohxHeaderLen, 4, 0)
                            If PohxDist IsNot Nothing Then
                                ' The district is padded to 2 and passed through VBStrToHPStr,
                                ' with no zero-fill step as in the QDBI branch.
                                .PohxDist = VBStrToHPStr(PohxDist.PadRight(2), 2)
                            Else
                                .PohxDist = VBStrToHPStr(Space(2), 2)
                            End If
                            If PohxYear IsNot Nothing Then
                                ' The year is stored as its 2 characters as given, with no
                                ' year-pattern conversion.
                                .PohxYear = VBStrToHPStr(PohxYear.PadRight(2), 2)
                            Else
                                .PohxYear = VBStrToHPStr(Space(2), 2)
                            End If
                            If PohxNo IsNot Nothing Then
                                .PohxNo = VBStrToHPStr(PohxNo.PadRight(6), 6)
                            Else
                                .PohxNo = VBStrToHPStr(Space(6), 6)
                            End If
                            .PohxDateEnt = VBDateToHPUnsignedNum(PohxDateEnt)
                            .PohxDatePaid = VBDateToHPUnsignedNum(PohxDatePaid)
                            .PohxDate = VBDateToHPUnsignedNum(PohxDate)
                            If PohxVeNo IsNot Nothing Then
                                .PohxVeNo = VBStrToHPStr(PohxVeNo.PadRight(6), 6)
                            Else
                                .PohxVeNo = VBStrToHPStr(Space(6), 6)
                            End If
                            If PohxApprovedFlag IsNot Nothing Then
                                .PohxApprovedFlag = VBStrToHPStr(PohxApprovedFlag.PadRight(1), 1)
                            Else
                                .PohxApprovedFlag = VBStrToHPStr(Space(1), 1)
                            End If
                            If PohxEcommerceFlag IsNot Nothing Then
                                .PohxEcommerceFlag = VBStrToHPStr(PohxEcommerceFlag.PadRight(1), 1)
                            Else
                                .PohxEcommerceFlag = VBStrToHPStr(Space(1), 1)
                            End If
                            If PohxDesc IsNot Nothing Then
                                .PohxDesc = VBStrToHPStr(PohxDesc.PadRight(30), 30)
                            Else
                                .PohxDesc = VBStrToHPStr(Space(30), 30)
                            End If
                            If PohxReqNo IsNot Nothing Then
                                .PohxReqNo = VBStrToHPStr(PohxReqNo.PadRight(6), 6)
                            Else
                                .PohxReqNo = VBStrToHPStr(Space(6), 6)
                            End If
                            If PohxVeAddrNo IsNot Nothing Then
                                .PohxVeAddrNo = VBStrToHPStr(PohxVeAddrNo.PadRight(2), 2)
                            Else
                                .PohxVeAddrNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If PohxType IsNot Nothing Then
                                .PohxType = VBStrToHPStr(PohxType.PadRight(2), 2)
                            Else
                                .PohxType = VBStrToHPStr(Space(2), 2)
                            End If
                            .PohxAuditDate = VBDateToHPUnsignedNum(PohxAuditDate)
                            If PohxAuditId IsNot Nothing Then
                                ' The audit id is 4 characters wide in this layout, against 8 in
                                ' the QDBI branch.
                                .PohxAuditId = VBStrToHPStr(PohxAuditId.PadRight(4), 4)
                            Else
                                .PohxAuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            .PohxAuditTime = VarToHPUnsignedNum(PohxAuditTime, 8, 0)
                            If PohxRfu IsNot Nothing Then
                                .PohxRfu = VBStrToHPStr(PohxRfu.PadRight(50), 50)
                            Else
                                .PohxRfu = VBStrToHPStr(Space(50), 50)
                            End If
                            .PohxAtiLen = VarToHPUnsignedNum(PohxAtiLen, 4, 0)
                            .PohxAtiMax = VarToHPUnsignedNum(PohxAtiMax, 4, 0)
                        End With

                        ' As in the QDBI branch, the result comes from the layout's serializer,
                        ' and sHPInt keeps the values afterward.
                        Return sHPInt.AsString

                    Catch ex As Exception
                        ' The same report-then-throw handling as the QDBI branch, so both layouts
                        ' fail the same way.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Parses text into a new PO_HEADER rather than changing this one's data members. The
        ''' chosen layout field (sQDBIInt or sHPInt) of the instance it is called on is replaced by
        ''' the parsed layout. Each layout member is a character array, so it is wrapped in New
        ''' String before conversion.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PO_HEADER
            Try
                Dim TempPO_HEADER As New PO_HEADER
                ' Format names are matched the same way as in AsString, so text must be read back
                ' with the same format name it was written with.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The text is parsed by the layout's FromString, and the result overwrites
                        ' this instance's sQDBIInt, which is the state that AsString also fills.
                        sQDBIInt = sQDBIInt.FromString(str)

                        With TempPO_HEADER
                            .PohxHeaderLen = HPUnsignedNumToVar(New String(sQDBIInt.PohxHeaderLen), 0)
                            ' DeflateString reverses the QDBI district handling, taking the
                            ' 3-character zero-filled field back to width 2.
                            .PohxDist = DeflateString(New String(sQDBIInt.PohxDist), 2, "0", True)
                            ' The "XX" pattern returns the two-character year that the QDBI branch
                            ' of AsString expanded with "XXXX".
                            .PohxYear = QDBIYearToVBStr(New String(sQDBIInt.PohxYear), "XX")
                            .PohxNo = HPStrToVBStr(New String(sQDBIInt.PohxNo))
                            .PohxDateEnt = HPUnsignedNumToVBDate(New String(sQDBIInt.PohxDateEnt))
                            .PohxDatePaid = HPUnsignedNumToVBDate(New String(sQDBIInt.PohxDatePaid))
                            .PohxDate = HPUnsignedNumToVBDate(New String(sQDBIInt.PohxDate))
                            .PohxVeNo = HPStrToVBStr(New String(sQDBIInt.PohxVeNo))
                            .PohxApprovedFlag = HPStrToVBStr(New String(sQDBIInt.PohxApprovedFlag))
                            .PohxEcommerceFlag = HPStrToVBStr(New String(sQDBIInt.PohxEcommerceFlag))
                            .PohxDesc = HPStrToVBStr(New String(sQDBIInt.PohxDesc))
                            .PohxReqNo = HPStrToVBStr(New String(sQDBIInt.PohxReqNo))
                            .PohxVeAddrNo = HPStrToVBStr(New String(sQDBIInt.PohxVeAddrNo))
                            .PohxType = HPStrToVBStr(New String(sQDBIInt.PohxType))
                            .PohxAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.PohxAuditDate))
                            .PohxAuditId = HPStrToVBStr(New String(sQDBIInt.PohxAuditId))
                            ' Counters come back through HPUnsignedNumToVar with 0 as the second
                            ' argument, as the inverse of VarToHPUnsignedNum.
                            .PohxAuditTime = HPUnsignedNumToVar(New String(sQDBIInt.PohxAuditTime), 0)
                            .PohxRfu = HPStrToVBStr(New String(sQDBIInt.PohxRfu))
                            .PohxAtiLen = HPUnsignedNumToVar(New String(sQDBIInt.PohxAtiLen), 0)
                            .PohxAtiMax = HPUnsignedNumToVar(New String(sQDBIInt.PohxAtiMax), 0)
                        End With

                    ' Default layout: district and year are read as plain strings, matching how
                    ' this branch of AsString wrote them.
                    Case Else
                        ' This instance's sHPInt is replaced by the parsed layout before its
                        ' members are copied out.
                        sHPInt = sHPInt.FromString(str)

                        With TempPO_HEADER
                            .PohxHeaderLen = HPUnsignedNumToVar(New String(sHPInt.PohxHeaderLen), 0)
                            ' HPStrToVBStr is used for every text member here, including district
                            ' and year.
                            .PohxDist = HPStrToVBStr(New String(sHPInt.PohxDist))
                            .PohxYear = HPStrToVBStr(New String(sHPInt.PohxYear))
                            .PohxNo = HPStrToVBStr(New String(sHPInt.PohxNo))
                            .PohxDateEnt = HPUnsignedNumToVBDate(New String(sHPInt.PohxDateEnt))
                            .PohxDatePaid = HPUnsignedNumToVBDate(New String(sHPInt.PohxDatePaid))
                            .PohxDate = HPUnsignedNumToVBDate(New String(sHPInt.PohxDate))
                            .PohxVeNo = HPStrToVBStr(New String(sHPInt.PohxVeNo))
                            .PohxApprovedFlag = HPStrToVBStr(New String(sHPInt.PohxApprovedFlag))
                            .PohxEcommerceFlag = HPStrToVBStr(New String(sHPInt.PohxEcommerceFlag))
                            .PohxDesc = HPStrToVBStr(New String(sHPInt.PohxDesc))
                            .PohxReqNo = HPStrToVBStr(New String(sHPInt.PohxReqNo))
                            .PohxVeAddrNo = HPStrToVBStr(New String(sHPInt.PohxVeAddrNo))
                            .PohxType = HPStrToVBStr(New String(sHPInt.PohxType))
                            .PohxAuditDate = HPUnsignedNumToVBDate(New String(sHPInt.PohxAuditDate))
                            .PohxAuditId = HPStrToVBStr(New String(sHPInt.PohxAuditId))
                            .PohxAuditTime = HPUnsignedNumToVar(New String(sHPInt.PohxAuditTime), 0)
                            .PohxRfu = HPStrToVBStr(New String(sHPInt.PohxRfu))
                            .PohxAtiLen = HPUnsignedNumToVar(New String(sHPInt.PohxAtiLen), 0)
                            .PohxAtiMax = HPUnsignedNumToVar(New String(sHPInt.PohxAtiMax), 0)
                        End With
                End Select

                ' The returned structure is a separate copy holding only the converted values.
                Return TempPO_HEADER
            Catch ex As Exception
                ' On failure a message box is shown and an ApplicationException is thrown, so a
                ' bad record never returns a partly filled header.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>PO_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>PO_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Delegates to AsString, so the text comes from this structure's own fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the PO_HEADER from FromString through the interface type, which boxes the
        ''' structure.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

#End Region

End Class
