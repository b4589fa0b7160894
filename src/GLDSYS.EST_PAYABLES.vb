' Builds a fixed-width string from one EST_PAYABLES record in one of two layouts, chosen by the
' format string given to AsString: "QDBI" selects the sQDBIInt layout and any other value selects
' the sHPInt layout. Each string member is padded to its layout width, or replaced by that many
' spaces when it is Nothing. It is then passed to a QSSHPNet converter and stored in the matching
' field of the chosen layout member, whose own AsString produces the result. The two layouts
' differ in field widths, in converters and in which fields they carry, so a change to one field
' usually needs checking in both branches. Any error is shown in a message box and then rethrown
' as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
''' <summary>
''' Class GLDSYS
''' </summary>
''' <remarks></remarks>
Partial Public Class GLDSYS

    Partial Public Structure EST_PAYABLES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Returns the record serialized in the requested layout by filling the structure's own
        ''' sQDBIInt or sHPInt member and then calling that member's AsString. The layout members
        ''' keep the values written here after the call returns.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString 'Structure EST_PAYABLES
            ' Trim and UCase make the test ignore case and surrounding blanks, so " qdbi " still
            ' selects the QDBI layout. Trim of Nothing gives an empty string, so a Nothing
            ' argument falls through to the other layout.
            Dim ls_transform As String = Trim(UCase(DataFormatString))
            'If No data format string is passed then return a HP String
            If ls_transform = "QDBI" Then
                Try
                    ' The With block assigns straight into the structure's own sQDBIInt field, so
                    ' the final sQDBIInt.AsString call reads back exactly the values set in this
                    ' block.
                    With sQDBIInt
                        If (Not RefDist Is Nothing) Then
                            ' In this layout RefDist is padded to 3 characters and sent through
                            ' InflateString with "0" and False, while the other layout stores it
                            ' as 2 characters through VBStrToHPStr. For example, "7" reaches
                            ' InflateString as "7  ".
                            .RefDist = QSSHPNet.InflateString(RefDist.PadRight(3), 3, "0", False)
                        Else
                            .RefDist = QSSHPNet.InflateString(Space(3), 3, "0", False)
                        End If
                        If (Not RefYear Is Nothing) Then
                            ' RefYear is padded to 4 characters and converted by VBStrToQDBIYear
                            ' with "XXXX". The other layout keeps RefYear as a plain 2-character
                            ' string.
                            .RefYear = QSSHPNet.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
                        Else
                            .RefYear = QSSHPNet.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If (Not No Is Nothing) Then
                            ' The Nothing check matters because calling PadRight on Nothing raises
                            ' NullReferenceException, which the Catch would turn into a message
                            ' box and an ApplicationException. PadRight only lengthens a string,
                            ' so a value longer than 6 characters reaches the converter at its
                            ' full length.
                            .No = QSSHPNet.VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = QSSHPNet.VBStrToHPStr(Space(6), 6)
                        End If
                        If (Not Reference Is Nothing) Then
                            .Reference = QSSHPNet.VBStrToHPStr(Reference.PadRight(6), 6)
                        Else
                            .Reference = QSSHPNet.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Dates use VBDateToHPUnsignedNum here but VBDateToCOMP in the other
                        ' layout. They are passed without a Nothing check or padding.
                        .DatePaid = QSSHPNet.VBDateToHPUnsignedNum(DatePaid)

                        .DateStamp = QSSHPNet.VBDateToHPUnsignedNum(DateStamp)
                        If Not VeNo Is Nothing Then
                            .VeNo = QSSHPNet.VBStrToHPStr(VeNo.PadRight(6), 6)
                        Else
                            .VeNo = QSSHPNet.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Acctclass is 50 characters in this layout and 40 in the other one.
                        ' MapAcctclass follows the same split.
                        If (Not Acctclass Is Nothing) Then
                            .Acctclass = QSSHPNet.VBStrToHPStr(Acctclass.PadRight(50), 50)
                        Else
                            .Acctclass = QSSHPNet.VBStrToHPStr(Space(50), 50)
                        End If
                        ' Amount and PaidAmt both pass 13 and 2, the same arguments as in the
                        ' other layout, but go through VarToQDBISignedNum rather than VarToCOMP3.
                        .Amount = QSSHPNet.VarToQDBISignedNum(Amount, 13, 2)
                        If Not Status Is Nothing Then
                            .Status = QSSHPNet.VBStrToHPStr(Status.PadRight(2), 2)
                        Else
                            .Status = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If
                        .PaidAmt = QSSHPNet.VarToQDBISignedNum(PaidAmt, 13, 2)

                        ' DiscountPct passes 2 and 2 in both layouts. Only the converter differs
                        ' between them.
                        .DiscountPct = QSSHPNet.VarToQDBISignedNum(DiscountPct, 2, 2)
                        If Not OverrideTrans Is Nothing Then
                            .OverrideTrans = QSSHPNet.VBStrToHPStr(OverrideTrans.PadRight(1), 1)
                        Else
                            .OverrideTrans = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Velposted Is Nothing Then
                            .Velposted = QSSHPNet.VBStrToHPStr(Velposted.PadRight(1), 1)
                        Else
                            .Velposted = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not DiscountFlag Is Nothing Then
                            .DiscountFlag = QSSHPNet.VBStrToHPStr(DiscountFlag.PadRight(1), 1)
                        Else
                            .DiscountFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not MapFlag Is Nothing Then
                            .MapFlag = QSSHPNet.VBStrToHPStr(MapFlag.PadRight(1), 1)
                        Else
                            .MapFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If
                        .AuditDate = QSSHPNet.VBDateToHPUnsignedNum(AuditDate)
                        ' AuditId is 8 characters in this layout and 4 in the other one, so the
                        ' same value can be cut off differently depending on the format.
                        If (Not AuditId Is Nothing) Then
                            .AuditId = QSSHPNet.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = QSSHPNet.VBStrToHPStr(Space(8), 8)
                        End If
                        ' AuditTime passes 8 and 0 to an unsigned converter here. The other layout
                        ' sends the same arguments to VarToCOMP.
                        .AuditTime = QSSHPNet.VarToHPUnsignedNum((AuditTime), 8, 0)
                        If (Not AuditSource Is Nothing) Then
                            .AuditSource = QSSHPNet.VBStrToHPStr(AuditSource.PadRight(8), 8)
                        Else
                            .AuditSource = QSSHPNet.VBStrToHPStr(Space(8), 8)
                        End If
                        ' This layout has PoNo but no PoRefDist or PoRefYear, and it also leaves
                        ' out DiNo, YrNo and Rfu50. Those members are ignored when "QDBI" is
                        ' requested.
                        If (Not PoNo Is Nothing) Then
                            .PoNo = QSSHPNet.VBStrToHPStr(PoNo.PadRight(6), 6)
                        Else
                            .PoNo = QSSHPNet.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not MapAcctclass Is Nothing Then
                            .MapAcctclass = QSSHPNet.VBStrToHPStr(MapAcctclass.PadRight(50), 50)
                        Else
                            .MapAcctclass = QSSHPNet.VBStrToHPStr(Space(50), 50)
                        End If
                        If Not VeAddrNo Is Nothing Then
                            .VeAddrNo = QSSHPNet.VBStrToHPStr(VeAddrNo.PadRight(2), 2)
                        Else
                            .VeAddrNo = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Desc Is Nothing Then
                            .Desc = QSSHPNet.VBStrToHPStr(Desc.PadRight(30), 30)
                        Else
                            .Desc = QSSHPNet.VBStrToHPStr(Space(30), 30)
                        End If

                        ' Assigning to the function name sets the return value. This line is
                        ' reached only when every conversion above succeeded.
                        AsString = sQDBIInt.AsString()
                    End With

                Catch ex As Exception
                    ' MsgBox waits for the user to dismiss the box before the exception is thrown.
                    ' The ApplicationException carries the original message and stack trace only
                    ' as text, with no inner exception attached.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This branch runs for every format string other than "QDBI", including an
                    ' empty string. It writes into the structure's own sHPInt field.
                    With sHPInt
                        If (Not RefDist Is Nothing) Then
                            ' In this layout RefDist and RefYear are plain 2-character strings.
                            ' They skip the special conversions used by the QDBI layout.
                            .RefDist = QSSHPNet.VBStrToHPStr(RefDist.PadRight(2), 2)
                        Else
                            .RefDist = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If
                        If (Not RefYear Is Nothing) Then
                            .RefYear = QSSHPNet.VBStrToHPStr(RefYear.PadRight(2), 2)
                        Else
                            .RefYear = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If
                        If (Not No Is Nothing) Then
                            .No = QSSHPNet.VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = QSSHPNet.VBStrToHPStr(Space(6), 6)
                        End If
                        ' DiNo and YrNo appear only in this layout, at 2 characters each. They are
                        ' padded or blank-filled the same way as the other string fields.
                        If Not DiNo Is Nothing Then
                            .DiNo = QSSHPNet.VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not YrNo Is Nothing Then
                            .YrNo = QSSHPNet.VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If (Not Reference Is Nothing) Then
                            .Reference = QSSHPNet.VBStrToHPStr(Reference.PadRight(6), 6)
                        Else
                            .Reference = QSSHPNet.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Dates here go through VBDateToCOMP, with the same lack of a Nothing
                        ' check as in the QDBI layout.
                        .DatePaid = QSSHPNet.VBDateToCOMP(DatePaid)

                        .DateStamp = QSSHPNet.VBDateToCOMP(DateStamp)
                        If Not VeNo Is Nothing Then
                            .VeNo = QSSHPNet.VBStrToHPStr(VeNo.PadRight(6), 6)
                        Else
                            .VeNo = QSSHPNet.VBStrToHPStr(Space(6), 6)
                        End If
                        If (Not Acctclass Is Nothing) Then
                            .Acctclass = QSSHPNet.VBStrToHPStr(Acctclass.PadRight(40), 40)
                        Else
                            .Acctclass = QSSHPNet.VBStrToHPStr(Space(40), 40)
                        End If
                        ' Amount and PaidAmt use VarToCOMP3, while DiscountPct and AuditTime use
                        ' VarToCOMP. A field moved between these groups would change its encoding.
                        .Amount = QSSHPNet.VarToCOMP3(Amount, 13, 2)
                        If Not Status Is Nothing Then
                            .Status = QSSHPNet.VBStrToHPStr(Status.PadRight(2), 2)
                        Else
                            .Status = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If
                        .PaidAmt = QSSHPNet.VarToCOMP3(PaidAmt, 13, 2)

                        .DiscountPct = QSSHPNet.VarToCOMP(DiscountPct, 2, 2)
                        If Not OverrideTrans Is Nothing Then
                            .OverrideTrans = QSSHPNet.VBStrToHPStr(OverrideTrans.PadRight(1), 1)
                        Else
                            .OverrideTrans = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Velposted Is Nothing Then
                            .Velposted = QSSHPNet.VBStrToHPStr(Velposted.PadRight(1), 1)
                        Else
                            .Velposted = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not DiscountFlag Is Nothing Then
                            .DiscountFlag = QSSHPNet.VBStrToHPStr(DiscountFlag.PadRight(1), 1)
                        Else
                            .DiscountFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not MapFlag Is Nothing Then
                            .MapFlag = QSSHPNet.VBStrToHPStr(MapFlag.PadRight(1), 1)
                        Else
                            .MapFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If
                        .AuditDate = QSSHPNet.VBDateToCOMP(AuditDate)
                        If (Not AuditId Is Nothing) Then
                            ' AuditId is only 4 characters here. A longer value is still padded by
                            ' nothing and reaches VBStrToHPStr at its full length.
                            .AuditId = QSSHPNet.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If
                        .AuditTime = QSSHPNet.VarToCOMP((AuditTime), 8, 0)
                        If (Not AuditSource Is Nothing) Then
                            .AuditSource = QSSHPNet.VBStrToHPStr(AuditSource.PadRight(8), 8)
                        Else
                            .AuditSource = QSSHPNet.VBStrToHPStr(Space(8), 8)
                        End If
                        ' PoRefDist and PoRefYear exist only in this layout. Each is 2 characters
                        ' wide and precedes PoNo.
                        If (Not PoRefDist Is Nothing) Then
                            .PoRefDist = QSSHPNet.VBStrToHPStr(PoRefDist.PadRight(2), 2)
                        Else
                            .PoRefDist = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If
                        If (Not PoRefYear Is Nothing) Then
                            .PoRefYear = QSSHPNet.VBStrToHPStr(PoRefYear.PadRight(2), 2)
                        Else
                            .PoRefYear = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If
                        If (Not PoNo Is Nothing) Then
                            .PoNo = QSSHPNet.VBStrToHPStr(PoNo.PadRight(6), 6)
                        Else
                            .PoNo = QSSHPNet.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not MapAcctclass Is Nothing Then
                            .MapAcctclass = QSSHPNet.VBStrToHPStr(MapAcctclass.PadRight(40), 40)
                        Else
                            .MapAcctclass = QSSHPNet.VBStrToHPStr(Space(40), 40)
                        End If
                        If Not VeAddrNo Is Nothing Then
                            .VeAddrNo = QSSHPNet.VBStrToHPStr(VeAddrNo.PadRight(2), 2)
                        Else
                            .VeAddrNo = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Desc Is Nothing Then
                            .Desc = QSSHPNet.VBStrToHPStr(Desc.PadRight(30), 30)
                        Else
                            .Desc = QSSHPNet.VBStrToHPStr(Space(30), 30)
                        End If
                        ' Rfu50 is 18 characters and exists only in this layout. It is the last
                        ' field filled before serializing.
                        If Not Rfu50 Is Nothing Then
                            .Rfu50 = QSSHPNet.VBStrToHPStr(Rfu50.PadRight(18), 18)
                        Else
                            .Rfu50 = QSSHPNet.VBStrToHPStr(Space(18), 18)
                        End If

                        ' The result comes from sHPInt's own AsString, so the field order and
                        ' final length depend on that member rather than on the order of the
                        ' assignments above.
                        AsString = sHPInt.AsString()
                    End With

                Catch ex As Exception
                    ' This is the same error handling as in the QDBI branch: a blocking message
                    ' box, then an ApplicationException built from the original message and stack
                    ' trace text.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
End Class
