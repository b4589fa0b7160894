' Converts a PO_REQ_ITEM between its field values and a flat record string, in one of two layouts
' chosen by DataFormatString. The value "QDBI" (case and surrounding blanks ignored) selects the
' sQDBIInt layout, and any other value selects sHPInt. AsString fills the chosen layout field by
' field through QSSHPNET converters and returns that layout's own text. FromString parses text
' through the layout's FromString and converts each field back into a new PO_REQ_ITEM. Both
' directions store the layout in this instance's sQDBIInt or sHPInt member, and the interface
' methods at the end forward to them.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS

    Partial Public Structure PO_REQ_ITEM
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds the record text from this instance's fields. Both branches handle the same twenty
        ''' fields in the same order, but widths and numeric encodings differ between the layouts. A
        ''' change to one field usually needs a matching change in the other branch and in
        ''' FromString.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim BooleanFieldString As String

            ' Normalizing lets " qdbi " or "Qdbi" select the first layout; any other text selects
            ' the second layout.
            BooleanFieldString = Trim(UCase(DataFormatString))
            ' This comparison and the one in FromString must stay identical, or a record could be
            ' written in one layout and read back in the other.
            If BooleanFieldString = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each string field is treated the same way: Nothing becomes Space(n) of
                        ' the field width, and any other value is PadRight(n). PadRight only
                        ' lengthens, so a longer value reaches the converter at full length. For
                        ' example, "7" becomes "7  " for width 3.
                        If RefDist Is Nothing Then
                            ' RefDist is 3 wide here, with "0" given to InflateString, but only 2
                            ' wide in the other layout. FromString deflates it back to 2, so the
                            ' two layouts read back with the same width.
                            .RefDist = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                        Else
                            .RefDist = TELTANORNetBase.QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False)
                        End If
                        ' RefYear goes through a year converter with a 4-wide "XXXX" pattern here.
                        ' The other layout stores it as a plain 2-wide string, and FromString
                        ' reads it back with the "XX" pattern.
                        If RefYear Is Nothing Then
                            .RefYear = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        Else
                            .RefYear = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
                        End If
                        If PrNo Is Nothing Then
                            .PrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), CType(6, Short))
                        Else
                            .PrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PrNo.PadRight(6), CType(6, Short))
                        End If
                        If LineNo Is Nothing Then
                            .LineNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), CType(4, Short))
                        Else
                            .LineNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), CType(4, Short))
                        End If
                        ' The numeric arguments 6 and 2 give the field's digit size and its
                        ' decimal places. FromString reads this field back with 2 decimals, so
                        ' both numbers must change together.
                        .Quantity = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Quantity, 6, 2)
                        If UnitIssue Is Nothing Then
                            .UnitIssue = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), CType(4, Short))
                        Else
                            .UnitIssue = TELTANORNetBase.QSSHPNET.VBStrToHPStr(UnitIssue.PadRight(4), CType(4, Short))
                        End If
                        ' Price uses scale 4 (11, 4), matching the 4 passed when FromString reads
                        ' it back.
                        .Price = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Price, 11, 4)
                        If AcctLine Is Nothing Then
                            .AcctLine = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), CType(4, Short))
                        Else
                            .AcctLine = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AcctLine.PadRight(4), CType(4, Short))
                        End If
                        If SubjTax Is Nothing Then
                            .SubjTax = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), CType(1, Short))
                        Else
                            .SubjTax = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SubjTax.PadRight(1), CType(1, Short))
                        End If
                        If AcctSplit Is Nothing Then
                            .AcctSplit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), CType(1, Short))
                        Else
                            .AcctSplit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AcctSplit.PadRight(1), CType(1, Short))
                        End If
                        If SkNo Is Nothing Then
                            .SkNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), CType(6, Short))
                        Else
                            .SkNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SkNo.PadRight(6), CType(6, Short))
                        End If
                        If Status Is Nothing Then
                            .Status = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), CType(2, Short))
                        Else
                            .Status = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status.PadRight(2), CType(2, Short))
                        End If
                        If ItemNo Is Nothing Then
                            .ItemNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), CType(4, Short))
                        Else
                            .ItemNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ItemNo.PadRight(4), CType(4, Short))
                        End If
                        If Kind Is Nothing Then
                            .Kind = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), CType(1, Short))
                        Else
                            .Kind = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Kind.PadRight(1), CType(1, Short))
                        End If
                        If Asset Is Nothing Then
                            .Asset = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), CType(1, Short))
                        Else
                            .Asset = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Asset.PadRight(1), CType(1, Short))
                        End If
                        ' AuditDate is a date, not a string, so it has no Nothing check and goes
                        ' straight to the unsigned-number date converter.
                        .AuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        ' AuditId is 8 wide in this layout but 4 wide in the other one.
                        If AuditId Is Nothing Then
                            .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), CType(8, Short))
                        Else
                            .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), CType(8, Short))
                        End If
                        ' AuditTime is encoded as an unsigned number of size 8 with no decimals,
                        ' and it is read back with scale 0.
                        .AuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        If DiscountFlag Is Nothing Then
                            .DiscountFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), CType(1, Short))
                        Else
                            .DiscountFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiscountFlag.PadRight(1), CType(1, Short))
                        End If
                        ' DiscountPct uses (3, 4) and DiscountAmt uses (13, 2). The scales 4 and 2
                        ' reappear in FromString's conversions of these fields.
                        .DiscountPct = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DiscountPct, 3, 4)
                        .DiscountAmt = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DiscountAmt, 13, 2)

                        ' The layout type renders its own fields, so the order and total length of
                        ' the returned text come from sQDBIInt's AsString, not from this method.
                        AsString = sQDBIInt.AsString
                    End With
                Catch ex As Exception

                    ' A failure shows a message box and then raises an ApplicationException. Its
                    ' text copies the original message and stack trace, so callers see the error
                    ' twice: once on screen and once as an exception.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' This branch serves every format string other than "QDBI". It uses plain strings
                ' for RefDist and RefYear and different encoders for the numeric and date fields.
                Try
                    With sHPInt
                        If RefDist Is Nothing Then
                            ' RefDist and RefYear are both 2 wide here, with no inflation or year
                            ' pattern.
                            .RefDist = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), CType(2, Short))
                        Else
                            .RefDist = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), CType(2, Short))
                        End If
                        If RefYear Is Nothing Then
                            .RefYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), CType(2, Short))
                        Else
                            .RefYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), CType(2, Short))
                        End If
                        If PrNo Is Nothing Then
                            .PrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), CType(6, Short))
                        Else
                            .PrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PrNo.PadRight(6), CType(6, Short))
                        End If
                        If LineNo Is Nothing Then
                            .LineNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), CType(4, Short))
                        Else
                            .LineNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), CType(4, Short))
                        End If
                        ' Quantity is encoded as an unsigned number here, with the same (6, 2)
                        ' arguments used as a signed number in the other layout.
                        .Quantity = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Quantity, 6, 2)
                        If UnitIssue Is Nothing Then
                            .UnitIssue = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), CType(4, Short))
                        Else
                            .UnitIssue = TELTANORNetBase.QSSHPNET.VBStrToHPStr(UnitIssue.PadRight(4), CType(4, Short))
                        End If
                        ' Price, DiscountPct and DiscountAmt use VarToCOMP3 with the same digit
                        ' and scale pairs as the other branch. COMP3ToVar in FromString takes the
                        ' same pairs.
                        .Price = TELTANORNetBase.QSSHPNET.VarToCOMP3(Price, 11, 4)
                        If AcctLine Is Nothing Then
                            .AcctLine = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), CType(4, Short))
                        Else
                            .AcctLine = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AcctLine.PadRight(4), CType(4, Short))
                        End If
                        If SubjTax Is Nothing Then
                            .SubjTax = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), CType(1, Short))
                        Else
                            .SubjTax = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SubjTax.PadRight(1), CType(1, Short))
                        End If
                        If AcctSplit Is Nothing Then
                            .AcctSplit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), CType(1, Short))
                        Else
                            .AcctSplit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AcctSplit.PadRight(1), CType(1, Short))
                        End If
                        If SkNo Is Nothing Then
                            .SkNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), CType(6, Short))
                        Else
                            .SkNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SkNo.PadRight(6), CType(6, Short))
                        End If
                        If Status Is Nothing Then
                            .Status = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), CType(2, Short))
                        Else
                            .Status = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status.PadRight(2), CType(2, Short))
                        End If
                        If ItemNo Is Nothing Then
                            .ItemNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), CType(4, Short))
                        Else
                            .ItemNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ItemNo.PadRight(4), CType(4, Short))
                        End If
                        If Kind Is Nothing Then
                            .Kind = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), CType(1, Short))
                        Else
                            .Kind = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Kind.PadRight(1), CType(1, Short))
                        End If
                        If Asset Is Nothing Then
                            .Asset = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), CType(1, Short))
                        Else
                            .Asset = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Asset.PadRight(1), CType(1, Short))
                        End If
                        ' AuditDate and AuditTime use the COMP converters here. FromString
                        ' reverses them with COMPToVBDate and COMPToVar.
                        .AuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate)
                        If AuditId Is Nothing Then
                            ' AuditId is 4 wide in this layout, half the width used in the other
                            ' one.
                            .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), CType(4, Short))
                        Else
                            .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), CType(4, Short))
                        End If
                        .AuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        If DiscountFlag Is Nothing Then
                            .DiscountFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), CType(1, Short))
                        Else
                            .DiscountFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiscountFlag.PadRight(1), CType(1, Short))
                        End If
                        .DiscountPct = TELTANORNetBase.QSSHPNET.VarToCOMP3(DiscountPct, 3, 4)
                        .DiscountAmt = TELTANORNetBase.QSSHPNET.VarToCOMP3(DiscountAmt, 13, 2)

                        ' Returns the text as rendered by the sHPInt layout from the values just
                        ' assigned.
                        AsString = sHPInt.AsString
                    End With
                Catch ex As Exception

                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

        End Function

        ''' <summary>
        ''' Parses str in the chosen layout and returns a new PO_REQ_ITEM holding the converted
        ''' values. As a side effect, the parsed layout is also kept in this instance's sQDBIInt or
        ''' sHPInt member.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PO_REQ_ITEM

            Dim tThis As New PO_REQ_ITEM
            Dim BooleanFieldString As String

            Try

                ' Uses the same normalization as AsString, so text produced with a given format
                ' string reads back under that same string.
                BooleanFieldString = Trim(UCase(DataFormatString))

                If BooleanFieldString = "QDBI" Then
                    ' The layout's FromString splits str into its fields. Those raw field values
                    ' are then converted one by one into tThis.
                    sQDBIInt = Me.sQDBIInt.FromString(str)
                    With tThis
                        ' RefDist is deflated to 2 characters with "0", undoing the 3-wide
                        ' inflation done by AsString.
                        .RefDist = TELTANORNetBase.QSSHPNET.DeflateString(CType(sQDBIInt.RefDist, String), 2, "0", True)
                        ' RefYear is converted back with the 2-character "XX" pattern, while
                        ' AsString wrote it with "XXXX".
                        .RefYear = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(CType(sQDBIInt.RefYear, String), "XX")
                        .PrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.PrNo, String))
                        .LineNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.LineNo, String))
                        ' The scale passed here (2) must match the decimals used when Quantity was
                        ' written. CDbl turns the returned value into a Double before it is
                        ' stored.
                        .Quantity = CDbl(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(CType(sQDBIInt.Quantity, String), 2))
                        .UnitIssue = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.UnitIssue, String))
                        .Price = CDbl(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(CType(sQDBIInt.Price, String), 4))
                        .AcctLine = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.AcctLine, String))
                        .SubjTax = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.SubjTax, String))
                        .AcctSplit = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.AcctSplit, String))
                        .SkNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.SkNo, String))
                        .Status = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.Status, String))
                        .ItemNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.ItemNo, String))
                        .Kind = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.Kind, String))
                        .Asset = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.Asset, String))
                        ' AuditDate and AuditTime are decoded from the unsigned-number form
                        ' written by the matching converters in AsString.
                        .AuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(CType(sQDBIInt.AuditDate, String))
                        .AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.AuditId, String))
                        .AuditTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(CType(sQDBIInt.AuditTime, String), 0)
                        .DiscountFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.DiscountFlag, String))
                        .DiscountPct = CDbl(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(CType(sQDBIInt.DiscountPct, String), 4))
                        .DiscountAmt = CDbl(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(CType(sQDBIInt.DiscountAmt, String), 2))

                    End With
                Else
                    ' This is the non-"QDBI" path. String fields are passed through HPStrToVBStr
                    ' with no width adjustment.
                    sHPInt = Me.sHPInt.FromString(str)
                    With tThis
                        .RefDist = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.RefDist, String))
                        .RefYear = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.RefYear, String))
                        .PrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.PrNo, String))
                        .LineNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.LineNo, String))
                        ' Quantity is read as unsigned with 2 decimals. The value is assigned
                        ' without CDbl, relying on Option Strict Off for the implicit conversion.
                        .Quantity = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(CType(sHPInt.Quantity, String), 2)
                        .UnitIssue = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.UnitIssue, String))
                        ' COMP3ToVar receives both the digit count and the scale. These are (11,
                        ' 4) for Price, (3, 4) for DiscountPct and (13, 2) for DiscountAmt,
                        ' mirroring VarToCOMP3 in AsString.
                        .Price = TELTANORNetBase.QSSHPNET.COMP3ToVar(CType(sHPInt.Price, String), 11, 4)
                        .AcctLine = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.AcctLine, String))
                        .SubjTax = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.SubjTax, String))
                        .AcctSplit = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.AcctSplit, String))
                        .SkNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.SkNo, String))
                        .Status = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.Status, String))
                        .ItemNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.ItemNo, String))
                        .Kind = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.Kind, String))
                        .Asset = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.Asset, String))
                        .AuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(CType(sHPInt.AuditDate, String))
                        .AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.AuditId, String))
                        .AuditTime = TELTANORNetBase.QSSHPNET.COMPToVar(CType(sHPInt.AuditTime, String), 0)
                        .DiscountFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.DiscountFlag, String))
                        .DiscountPct = TELTANORNetBase.QSSHPNET.COMP3ToVar(CType(sHPInt.DiscountPct, String), 3, 4)
                        .DiscountAmt = TELTANORNetBase.QSSHPNET.COMP3ToVar(CType(sHPInt.DiscountAmt, String), 13, 2)

                    End With
                End If

            Catch ex As Exception
                ' Same reporting as AsString: a message box first, then an ApplicationException
                ' carrying the text. Because the exception is raised, tThis is never returned on
                ' failure.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            ' tThis is a fresh structure, so this instance's own fields are left unchanged; only
            ' its layout member was updated above.
            FromString = tThis

        End Function

        ''' <summary>
        ''' The obj argument is not consulted. The text always comes from this instance's fields
        ''' through AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Returns the new structure built by FromString, boxed as IMasterfileRetriever, rather
        ''' than this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure

End Class
