' Converts an RC_HEADER record between its in-memory fields and one of two fixed-width text
' layouts, chosen by a format string: "QDBI" selects the layout held in the sQDBIInt member, and
' any other value selects the one held in sHPInt. AsString pads each field to its slot width,
' fills the matching buffer through the QSSHPNET converters and returns the buffer's text.
' FromString parses text into the same member buffer and converts each slot back into a new
' RC_HEADER. The two layouts differ in field set and widths, so a round trip through QDBI does not
' keep the DiNo, YrNo or XDd fields. ObjectToString and StringToObject expose the pair through
' IMasterfileRetriever.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
    'Masterfile Name:	RC_HEADER
    Partial Public Structure RC_HEADER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        '***********************
        '***** Declarations *****
        '***********************


        ' ***************************
        ' ***** Public Methods  *****
        ' ***************************
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' This is assigned only at the end of a successful Try block, and every Catch
            ' rethrows, so the final Return only runs after a buffer has been serialized.
            Dim sReturnString As String
            Dim sUCaseDataFormatString As String
            ' Both case and surrounding blanks are ignored, so " qdbi " selects the QDBI layout.
            ' Any other value, including an empty or null one, falls through to the HP layout.
            sUCaseDataFormatString = Trim(UCase(DataFormatString))
            If sUCaseDataFormatString = "QDBI" Then
                Try
                    ' The converted values are written into the instance's sQDBIInt member, not a
                    ' local copy, so the filled buffer stays on the instance after the call.
                    ' FromString later overwrites this same member.
                    With sQDBIInt
                        '***** Refurb Distribution Code
                        If Not RefDist Is Nothing Then
                            ' The distribution code is padded to three positions and passed to
                            ' InflateString with width 3 and "0". FromString reads the slot back
                            ' with DeflateString to width 2, while the HP layout stores RefDist as
                            ' plain two-character text.
                            .RefDist = QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False)
                        Else
                            ' The Nothing check is needed because calling PadRight on Nothing
                            ' would throw a NullReferenceException. Space(3) gives the converter
                            ' the same width as an empty value padded out. Every string field
                            ' below follows this pattern with its own width.
                            .RefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If

                        '***** Refurb Fiscal Year
                        If Not RefYear Is Nothing Then
                            ' In this layout the year is padded to four positions and converted
                            ' with the "XXXX" pattern. FromString reverses it with the "XX"
                            ' pattern, and the HP layout keeps RefYear as two characters of plain
                            ' text.
                            .RefYear = QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
                        Else
                            .RefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If

                        '***** Refurb Number
                        If Not No Is Nothing Then
                            ' The QDBI layout has no DiNo or YrNo slot, so neither field is
                            ' written here. On read, FromString fills both of them from the
                            ' RefDist and RefYear slots.
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        '***** Date Entered
                        .DateEntered = QSSHPNET.VBDateToHPUnsignedNum(DateEntered)

                        '***** Date Paid
                        .DatePaid = QSSHPNET.VBDateToHPUnsignedNum(DatePaid)

                        '***** Warrant Number
                        If Not WrNo Is Nothing Then
                            .WrNo = QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8)
                        Else
                            .WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        '***** Invoice Date
                        .InvDate = QSSHPNET.VBDateToHPUnsignedNum(InvDate)

                        '***** Invoice Number
                        If Not InvNo Is Nothing Then
                            ' Example: an InvNo of "INV-77" becomes those six characters followed
                            ' by 24 spaces, filling the 30-position slot. The same width is used
                            ' in both layouts.
                            .InvNo = QSSHPNET.VBStrToHPStr(InvNo.PadRight(30), 30)
                        Else
                            .InvNo = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        '***** Vendor Number
                        If Not VeNo Is Nothing Then
                            .VeNo = QSSHPNET.VBStrToHPStr(VeNo.PadRight(6), 6)
                        Else
                            .VeNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        '***** Batch Number
                        .Batch = QSSHPNET.VarToHPUnsignedNum(Batch, 4, 0)

                        '***** Hold
                        If Not Hold Is Nothing Then
                            ' Hold, Velposted, TransType and Filler are single-position slots, and
                            ' they are handled identically in both layouts.
                            .Hold = QSSHPNET.VBStrToHPStr(Hold.PadRight(1), 1)
                        Else
                            .Hold = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        '***** Vendor Posted
                        If Not Velposted Is Nothing Then
                            .Velposted = QSSHPNET.VBStrToHPStr(Velposted.PadRight(1), 1)
                        Else
                            .Velposted = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        '***** Trans Type
                        If Not TransType Is Nothing Then
                            .TransType = QSSHPNET.VBStrToHPStr(TransType.PadRight(1), 1)
                        Else
                            .TransType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        '***** Filler
                        If Not Filler Is Nothing Then
                            .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1)
                        Else
                            .Filler = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        '***** Vendor Address No
                        If Not VeAddrNo Is Nothing Then
                            .VeAddrNo = QSSHPNET.VBStrToHPStr(VeAddrNo.PadRight(2), 2)
                        Else
                            .VeAddrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        '***** Payment Due Date
                        .PaymentDueDate = QSSHPNET.VBDateToHPUnsignedNum(PaymentDueDate)

                        '***** Rfu
                        If Not Rfu Is Nothing Then
                            ' The reserved area is 38 positions here but 19 in the HP layout. The
                            ' HP layout gives part of that room to its XDd status and audit
                            ' fields.
                            .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(38), 38)
                        Else
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(38), 38)
                        End If

                        '***** Audit Date
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)

                        '***** Audit Id
                        If Not AuditId Is Nothing Then
                            ' AuditId takes 8 positions in QDBI but only 4 in HP. PadRight only
                            ' lengthens a string, so a longer value such as "ABCDEFGHIJ" reaches
                            ' VBStrToHPStr at full length. The width argument alone then decides
                            ' what is stored.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        '***** Audit Time
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)

                    End With
                    ' The returned text is whatever the buffer's own AsString produces from the
                    ' slots filled above.
                    sReturnString = sQDBIInt.AsString
                Catch excError As Exception
                    ' MsgBox shows a modal dialog, so the caller is blocked until the dialog is
                    ' dismissed. The exception is thrown only after that.
                    MsgBox("Error in public AsString.  " & _
                            "Class>GLDSYS and structure>RC_HEADER.  " & _
                            "message>" & excError.Message.ToString & _
                            "<stacktrace>" & excError.StackTrace.ToString)
                    ' The new ApplicationException carries only the original message and stack
                    ' trace as text, because the original exception is not passed as its inner
                    ' exception. Callers therefore catch ApplicationException whatever the
                    ' underlying error type was.
                    Throw New ApplicationException("Error in public AsString.  " & _
                                                   "Class>GLDSYS and structure>RC_HEADER.  " & _
                                                   "message>" & excError.Message.ToString & _
                                                   "<stacktrace>" & excError.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP layout has separate DiNo and YrNo slots and the XDd status and audit
                    ' group. Most dates here go through VBDateToCOMP. PaymentDueDate and
                    ' XDdAuditDate instead use VBDateToHPUnsignedNum, the same converter the QDBI
                    ' layout uses for its dates.
                    With sHPInt
                        '***** Refurb District Code
                        If Not RefDist Is Nothing Then
                            ' In this layout RefDist is two characters of plain text with no
                            ' InflateString step. The QDBI layout uses three positions for it.
                            .RefDist = QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2)
                        Else
                            .RefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        '***** Refurb Fiscal Year
                        If Not RefYear Is Nothing Then
                            .RefYear = QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2)
                        Else
                            .RefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        '***** Refurb Number
                        If Not No Is Nothing Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        '***** Refurb Distribution Code
                        If Not DiNo Is Nothing Then
                            ' DiNo is written from its own field here. The QDBI branch has no slot
                            ' for it at all.
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        '***** Refurb Fiscal Year
                        If Not YrNo Is Nothing Then
                            .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        '***** Date Entered
                        .DateEntered = QSSHPNET.VBDateToCOMP(DateEntered)

                        '***** Date Paid
                        .DatePaid = QSSHPNET.VBDateToCOMP(DatePaid)

                        '***** Warrant Number
                        If Not WrNo Is Nothing Then
                            .WrNo = QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8)
                        Else
                            .WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        '***** Invoice Date
                        .InvDate = QSSHPNET.VBDateToCOMP(InvDate)

                        '***** Invoice Number
                        If Not InvNo Is Nothing Then
                            .InvNo = QSSHPNET.VBStrToHPStr(InvNo.PadRight(30), 30)
                        Else
                            .InvNo = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        '***** Vendor Number
                        If Not VeNo Is Nothing Then
                            .VeNo = QSSHPNET.VBStrToHPStr(VeNo.PadRight(6), 6)
                        Else
                            .VeNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        '***** Batch Number
                        .Batch = QSSHPNET.VarToCOMP(Batch, 4, 0)

                        '***** Hold
                        If Not Hold Is Nothing Then
                            .Hold = QSSHPNET.VBStrToHPStr(Hold.PadRight(1), 1)
                        Else
                            .Hold = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        '***** Vendor Posted
                        If Not Velposted Is Nothing Then
                            .Velposted = QSSHPNET.VBStrToHPStr(Velposted.PadRight(1), 1)
                        Else
                            .Velposted = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        '***** Trans Type
                        If Not TransType Is Nothing Then
                            .TransType = QSSHPNET.VBStrToHPStr(TransType.PadRight(1), 1)
                        Else
                            .TransType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        '***** Filler
                        If Not Filler Is Nothing Then
                            .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1)
                        Else
                            .Filler = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        '***** Vendor Address No
                        If Not VeAddrNo Is Nothing Then
                            .VeAddrNo = QSSHPNET.VBStrToHPStr(VeAddrNo.PadRight(2), 2)
                        Else
                            .VeAddrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        '***** Payment Due Date
                        .PaymentDueDate = QSSHPNET.VBDateToHPUnsignedNum(PaymentDueDate)

                        '***** XDdStatus
                        If Not XDdStatus Is Nothing Then
                            ' The XDd fields exist only in the HP layout. A record serialized as
                            ' QDBI loses them, and reading QDBI text leaves them at their
                            ' defaults.
                            .XDdStatus = QSSHPNET.VBStrToHPStr(XDdStatus.PadRight(1), 1)
                        Else
                            .XDdStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        '***** XDdAuditId
                        If Not XDdAuditId Is Nothing Then
                            ' XDdAuditId uses 4 positions, the same width as AuditId in this
                            ' layout.
                            .XDdAuditId = QSSHPNET.VBStrToHPStr(XDdAuditId.PadRight(4), 4)
                        Else
                            .XDdAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        '***** XDdAuditDate
                        .XDdAuditDate = QSSHPNET.VBDateToHPUnsignedNum(XDdAuditDate)

                        '***** XDdAuditTime
                        .XDdAuditTime = QSSHPNET.VarToHPUnsignedNum(XDdAuditTime, 6, 0)

                        '***** Rfu
                        If Not Rfu Is Nothing Then
                            ' The reserved area shrinks to 19 positions in this layout, against 38
                            ' in QDBI.
                            .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(19), 19)
                        Else
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(19), 19)
                        End If

                        '***** Audit Date
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)

                        '***** Audit Id
                        If Not AuditId Is Nothing Then
                            ' Example: an AuditId of "AB" is stored as "AB" plus two spaces. The
                            ' QDBI layout would add six spaces for its 8-position slot.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        '***** Audit Time
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)

                    End With
                    ' The result is the HP buffer's own serialization of the slots just filled.
                    sReturnString = sHPInt.AsString
                Catch excError As Exception
                    MsgBox("Error in public AsString.  " & _
                           "Class>GLDSYS and structure>RC_HEADER.  " & _
                           "message>" & excError.Message.ToString & _
                           "<stacktrace>" & excError.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  " & _
                                                   "Class>GLDSYS and structure>RC_HEADER.  " & _
                                                   "message>" & excError.Message.ToString & _
                                                   "<stacktrace>" & excError.StackTrace.ToString)
                End Try
            End If
            Return sReturnString
        End Function


        ''' <summary>
        ''' Builds a new RC_HEADER from str, so the caller's own field values are left untouched.
        ''' The only part of the instance this changes is its sQDBIInt or sHPInt member, which is
        ''' used as the parse buffer.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As RC_HEADER
            Try
                Dim bsResult As RC_HEADER
                bsResult = New RC_HEADER
                Dim sUCaseDataFormatString As String
                ' Trim is applied before UCase here, the reverse of the order in AsString. The
                ' resulting comparison is the same either way.
                sUCaseDataFormatString = UCase(Trim(DataFormatString))
                If sUCaseDataFormatString = "QDBI" Then
                    ' Parsing overwrites this instance's sQDBIInt member, replacing whatever an
                    ' earlier AsString call left there.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With bsResult
                        ' This reverses the three-position QDBI slot written by AsString, using
                        ' DeflateString with target width 2, "0" and True.
                        .RefDist = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                        .RefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                        .No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                        ' DiNo is taken from the RefDist slot because the QDBI layout has no DiNo
                        ' slot. After a QDBI round trip, DiNo always equals RefDist, whatever it
                        ' was before.
                        .DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                        ' YrNo is likewise copied from the RefYear slot, so after a QDBI read it
                        ' always equals RefYear.
                        .YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                        .DateEntered = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateEntered))
                        .DatePaid = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DatePaid))
                        .WrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.WrNo))
                        .InvDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.InvDate))
                        .InvNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.InvNo))
                        .VeNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeNo))
                        ' Batch and AuditTime are read with HPUnsignedNumToVar and argument 0.
                        ' This is the counterpart of the VarToHPUnsignedNum write.
                        .Batch = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Batch), 0)
                        .Hold = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Hold))
                        .Velposted = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Velposted))
                        .TransType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TransType))
                        .Filler = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Filler))
                        .VeAddrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeAddrNo))
                        .PaymentDueDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PaymentDueDate))
                        ' XDdStatus, XDdAuditId, XDdAuditDate and XDdAuditTime are not assigned in
                        ' this branch. They keep the defaults of the new RC_HEADER.
                        .Rfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rfu))
                        .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        .AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        .AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                    End With
                Else
                    ' The HP branch parses into the sHPInt member, and every field, including the
                    ' XDd group, gets its own slot.
                    sHPInt = sHPInt.FromString(str)
                    With bsResult
                        .RefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDist))
                        .RefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYear))
                        .No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                        .DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                        .YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                        ' Dates that AsString wrote with VBDateToCOMP are read back with
                        ' COMPToVBDate, keeping each slot's encoding symmetric.
                        .DateEntered = QSSHPNET.COMPToVBDate(New String(sHPInt.DateEntered))
                        .DatePaid = QSSHPNET.COMPToVBDate(New String(sHPInt.DatePaid))
                        .WrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.WrNo))
                        .InvDate = QSSHPNET.COMPToVBDate(New String(sHPInt.InvDate))
                        .InvNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.InvNo))
                        .VeNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeNo))
                        .Batch = QSSHPNET.COMPToVar(New String(sHPInt.Batch), 0)
                        .Hold = QSSHPNET.HPStrToVBStr(New String(sHPInt.Hold))
                        .Velposted = QSSHPNET.HPStrToVBStr(New String(sHPInt.Velposted))
                        .TransType = QSSHPNET.HPStrToVBStr(New String(sHPInt.TransType))
                        .Filler = QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler))
                        .VeAddrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeAddrNo))
                        ' PaymentDueDate is read with HPUnsignedNumToVBDate, matching the
                        ' unsigned-number encoding AsString used for it in this layout.
                        .PaymentDueDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.PaymentDueDate))
                        .XDdStatus = QSSHPNET.HPStrToVBStr(New String(sHPInt.XDdStatus))
                        .XDdAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.XDdAuditId))
                        .XDdAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.XDdAuditDate))
                        ' XDdAuditTime is decoded as an unsigned number, unlike AuditTime, which
                        ' uses COMPToVar in this layout.
                        .XDdAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.XDdAuditTime), 0)
                        .Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                        .AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        .AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        .AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                    End With
                End If
                ' The new structure is returned by value, so the caller receives its own copy of
                ' the parsed fields.
                Return bsResult
            Catch excError As Exception
                ' The error handling matches AsString: a blocking dialog first, then an
                ' ApplicationException that carries the original message and stack trace as text.
                MsgBox("Error in Public FromString.  " & _
                        "Class>GLDSYS and structure>RC_HEADER.  " & _
                        "message>" & excError.Message.ToString & _
                        "<stacktrace>" & excError.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  " & _
                                               "Class>GLDSYS and structure>RC_HEADER.  " & _
                                               "message>" & excError.Message.ToString & _
                                               "<stacktrace>" & excError.StackTrace.ToString)
            End Try
        End Function

        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The text comes from this instance's own fields via AsString, with the same format
            ' selection rules.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Returning the structure through the interface type boxes the parsed RC_HEADER. Later
            ' changes to the boxed copy do not affect any other RC_HEADER value.
            Return FromString(str, DataFormatString)
        End Function
    End Structure
End Class
