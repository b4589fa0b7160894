' Converts one employee evaluation record between a structure of typed .NET fields and a
' fixed-width text record in one of two layouts, chosen by a format name: "QDBI", or the HP layout
' for any other name. AsString runs each field through a type-specific converter into the matching
' character-array field of a working buffer (sQDBIInt or sHPInt) and returns that buffer's
' AsString. FromString does the reverse: it fills the buffer from the string and converts each
' array back into a new D_EMP_EVALUATION. ObjectToString and StringToObject are the
' IMasterfileRetriever entry points and simply forward to these two. Both directions reuse the
' same buffer, so each call overwrites whatever the previous call left in it.
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    ''''''''''''''''''''''''''''''''''''
    '' START PERPAY.D_EMP_EVALUATION '''
    Partial Public Structure D_EMP_EVALUATION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Holds the decoded record. A Nothing string is written as blanks of the field's width.
        ''' Ssn0, DiNo, EvlDiNo, EvlSsn0 and Rfu are written only by the HP branch of AsString.
        ''' </summary>
        Public DiSsn As String     ''' Text
        ''' <summary>
        ''' Written with the argument 1, next to Ssn. The QDBI branch of FromString never sets it,
        ''' so it stays 0 after reading that layout.
        ''' </summary>
        Public Ssn0 As Integer     ''' Number
        Public Ssn As Integer      ''' Number
        Public DiNo As String      ''' Text
        Public YrNo As String      ''' Text
        Public Position As Integer       ''' Number
        Public PositionDesc As String      ''' Text
        Public EvlDiNo As String      ''' Text
        ''' <summary>
        ''' Like Ssn0, this is written and read only in the HP layout and is left at 0 when QDBI is
        ''' read.
        ''' </summary>
        Public EvlSsn0 As Integer      ''' Number
        Public EvlSsn As Integer       ''' Number
        ''' <summary>
        ''' Encoded differently per layout: as an unsigned number for QDBI and as COMP for HP. Each
        ''' layout must be decoded with its matching converter.
        ''' </summary>
        Public DateStamp As Date       ''' Date
        ''' <summary>
        ''' Written with the argument 4 in both layouts. QDBI encodes it as an unsigned number and
        ''' HP as COMP.
        ''' </summary>
        Public Rating As Integer       ''' Number
        Public Kind As String      ''' Text
        Public AuditId As String      ''' Text
        Public AuditDate As Date       ''' Date
        ''' <summary>
        ''' Follows the same encoding split as Rating, with the argument 8.
        ''' </summary>
        Public AuditTime As Integer       ''' Number
        Public EvrPositNo As String       ''' Text
        Public EvrPositName As String      ''' Text
        Public Status1 As String      ''' Text
        Public Status2 As String      ''' Text
        Public Status3 As String      ''' Text
        Public Status4 As String      ''' Text
        ''' <summary>
        ''' Exists only in the HP layout, two characters wide.
        ''' </summary>
        Public Rfu As String      ''' Text
        ''' <summary>
        ''' Date1 to Date4 are unsigned numbers in QDBI. In HP they are six-character strings that
        ''' FromString reads back with a "00" prefix.
        ''' </summary>
        Public Date1 As Date      ''' Date
        Public Date2 As Date       ''' Date
        Public Date3 As Date       ''' Date
        Public Date4 As Date       ''' Date

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ''' Given a retriever object, returns its values as a string in "HP System Data Format"
            ''' DataFormatString specifies the type of string to return.  Currently supported - "HP", "QDBI"
            Dim ReturnValue As String
            ' Trim and UCase make the match ignore case and surrounding spaces, so " qdbi "
            ' selects QDBI. Any other value, "HP" included, falls to the Else branch.
            Dim DataFormat As String = Trim(UCase(DataFormatString))
            If DataFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' The Nothing check matters because calling PadRight on Nothing throws.
                        ' PadRight only pads, so a longer value reaches the converter unshortened
                        ' and its fate depends on that converter.
                        If Not (Me.DiSsn Is Nothing) Then
                            ' DiSsn is three wide here but two in the HP layout. FromString
                            ' reverses this step with DeflateString, passing 2, "0" and True.
                            .DiSsn = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Me.DiSsn.PadRight(3), 3, "0", False).ToCharArray
                        Else
                            .DiSsn = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                        End If
                        .Ssn = VarToHPUnsignedNum(Me.Ssn, 9, 0).ToCharArray
                        If Not (Me.YrNo Is Nothing) Then
                            ' Padded to four and formatted with the pattern "XXXX". FromString
                            ' decodes it with QDBIYearToVBStr and "XX", the same two-character
                            ' width YrNo has in the HP layout.
                            .YrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Me.YrNo.PadRight(4), "XXXX").ToCharArray
                        Else
                            .YrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                        End If
                        .Position = VarToHPUnsignedNum(Me.Position, 6, 0).ToCharArray
                        If Not (Me.PositionDesc Is Nothing) Then
                            .PositionDesc = VBStrToHPStr(Me.PositionDesc.PadRight(8), 8).ToCharArray
                        Else
                            .PositionDesc = VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        .EvlSsn = VarToHPUnsignedNum(Me.EvlSsn, 9, 0).ToCharArray
                        ' Every date in this layout goes through VBDateToHPUnsignedNum, and
                        ' FromString reads it back with HPUnsignedNumToVBDate.
                        .DateStamp = VBDateToHPUnsignedNum(Me.DateStamp).ToCharArray
                        .Rating = VarToHPUnsignedNum(Me.Rating, 4, 0).ToCharArray
                        If Not (Me.Kind Is Nothing) Then
                            .Kind = VBStrToHPStr(Me.Kind.PadRight(2), 2).ToCharArray
                        Else
                            .Kind = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not (Me.AuditId Is Nothing) Then
                            ' AuditId is eight wide here against four in the HP layout, so a value
                            ' longer than four does not fit the HP layout the same way.
                            .AuditId = VBStrToHPStr(Me.AuditId.PadRight(8), 8).ToCharArray
                        Else
                            .AuditId = VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        .AuditDate = VBDateToHPUnsignedNum(Me.AuditDate).ToCharArray
                        .AuditTime = VarToHPUnsignedNum(Me.AuditTime, 8, 0).ToCharArray
                        If Not (Me.EvrPositNo Is Nothing) Then
                            .EvrPositNo = VBStrToHPStr(Me.EvrPositNo.PadRight(6), 6).ToCharArray
                        Else
                            .EvrPositNo = VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If Not (Me.EvrPositName Is Nothing) Then
                            .EvrPositName = VBStrToHPStr(Me.EvrPositName.PadRight(30), 30).ToCharArray
                        Else
                            .EvrPositName = VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not (Me.Status1 Is Nothing) Then
                            .Status1 = VBStrToHPStr(Me.Status1.PadRight(1), 1).ToCharArray
                        Else
                            .Status1 = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not (Me.Status2 Is Nothing) Then
                            .Status2 = VBStrToHPStr(Me.Status2.PadRight(1), 1).ToCharArray
                        Else
                            .Status2 = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not (Me.Status3 Is Nothing) Then
                            .Status3 = VBStrToHPStr(Me.Status3.PadRight(1), 1).ToCharArray
                        Else
                            .Status3 = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not (Me.Status4 Is Nothing) Then
                            .Status4 = VBStrToHPStr(Me.Status4.PadRight(1), 1).ToCharArray
                        Else
                            .Status4 = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        ' These dates use the same numeric encoding as DateStamp, unlike the
                        ' six-character strings of the HP layout.
                        .Date1 = VBDateToHPUnsignedNum(Me.Date1).ToCharArray
                        .Date2 = VBDateToHPUnsignedNum(Me.Date2).ToCharArray
                        .Date3 = VBDateToHPUnsignedNum(Me.Date3).ToCharArray
                        .Date4 = VBDateToHPUnsignedNum(Me.Date4).ToCharArray
                    End With
                    ' The order of assignments above does not decide field positions. The buffer's
                    ' own type fixes the layout, and its AsString produces the record.
                    ReturnValue = sQDBIInt.AsString
                Catch ex As Exception
                    ' The user is shown the error, and callers still receive it as an
                    ' ApplicationException. The original exception survives only as message and
                    ' stack-trace text inside the new message.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If Not (Me.DiSsn Is Nothing) Then
                            ' DiSsn is two characters here. There is no InflateString step, unlike
                            ' the QDBI branch.
                            .DiSsn = VBStrToHPStr(Me.DiSsn.PadRight(2), 2).ToCharArray
                        Else
                            .DiSsn = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' Ssn0 and EvlSsn0 are written only in this branch.
                        .Ssn0 = VarToHPUnsignedNum(Me.Ssn0, 1, 0).ToCharArray
                        .Ssn = VarToHPUnsignedNum(Me.Ssn, 9, 0).ToCharArray
                        If Not (Me.DiNo Is Nothing) Then
                            .DiNo = VBStrToHPStr(Me.DiNo.PadRight(2), 2).ToCharArray
                        Else
                            .DiNo = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not (Me.YrNo Is Nothing) Then
                            .YrNo = VBStrToHPStr(Me.YrNo.PadRight(2), 2).ToCharArray
                        Else
                            .YrNo = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        .Position = VarToHPUnsignedNum(Me.Position, 6, 0).ToCharArray
                        If Not (Me.PositionDesc Is Nothing) Then
                            .PositionDesc = VBStrToHPStr(Me.PositionDesc.PadRight(8), 8).ToCharArray
                        Else
                            .PositionDesc = VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If Not (Me.EvlDiNo Is Nothing) Then
                            .EvlDiNo = VBStrToHPStr(Me.EvlDiNo.PadRight(2), 2).ToCharArray
                        Else
                            .EvlDiNo = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        .EvlSsn0 = VarToHPUnsignedNum(Me.EvlSsn0, 1, 0).ToCharArray
                        .EvlSsn = VarToHPUnsignedNum(Me.EvlSsn, 9, 0).ToCharArray
                        ' DateStamp and AuditDate are written as COMP through VBDateToCOMP.
                        ' FromString must pair them with COMPToVBDate, or the bytes decode as
                        ' something else.
                        .DateStamp = VBDateToCOMP(Me.DateStamp).ToCharArray
                        ' The same 4 and 8 arguments appear as in the QDBI branch, but here
                        ' VarToCOMP is used instead of VarToHPUnsignedNum, so the two layouts are
                        ' not byte-compatible for these fields.
                        .Rating = VarToCOMP(Me.Rating, 4, 0).ToCharArray
                        If Not (Me.Kind Is Nothing) Then
                            .Kind = VBStrToHPStr(Me.Kind.PadRight(2), 2).ToCharArray
                        Else
                            .Kind = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not (Me.AuditId Is Nothing) Then
                            ' Padded to four. An eight-character AuditId stays eight long after
                            ' PadRight, and VBStrToHPStr decides what happens at width 4.
                            .AuditId = VBStrToHPStr(Me.AuditId.PadRight(4), 4).ToCharArray
                        Else
                            .AuditId = VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        .AuditDate = VBDateToCOMP(Me.AuditDate).ToCharArray
                        .AuditTime = VarToCOMP(Me.AuditTime, 8, 0).ToCharArray
                        If Not (Me.EvrPositNo Is Nothing) Then
                            .EvrPositNo = VBStrToHPStr(Me.EvrPositNo.PadRight(6), 6).ToCharArray
                        Else
                            .EvrPositNo = VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If Not (Me.EvrPositName Is Nothing) Then
                            .EvrPositName = VBStrToHPStr(Me.EvrPositName.PadRight(30), 30).ToCharArray
                        Else
                            .EvrPositName = VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        ' These dates are six-character text from VBDateToHPStr, unlike the COMP
                        ' encoding of DateStamp and AuditDate in the same layout.
                        .Date1 = VBDateToHPStr(Me.Date1, 6).ToCharArray
                        .Date2 = VBDateToHPStr(Me.Date2, 6).ToCharArray
                        .Date3 = VBDateToHPStr(Me.Date3, 6).ToCharArray
                        .Date4 = VBDateToHPStr(Me.Date4, 6).ToCharArray
                        If Not (Me.Status1 Is Nothing) Then
                            .Status1 = VBStrToHPStr(Me.Status1.PadRight(1), 1).ToCharArray
                        Else
                            .Status1 = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not (Me.Status2 Is Nothing) Then
                            .Status2 = VBStrToHPStr(Me.Status2.PadRight(1), 1).ToCharArray
                        Else
                            .Status2 = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not (Me.Status3 Is Nothing) Then
                            .Status3 = VBStrToHPStr(Me.Status3.PadRight(1), 1).ToCharArray
                        Else
                            .Status3 = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not (Me.Status4 Is Nothing) Then
                            .Status4 = VBStrToHPStr(Me.Status4.PadRight(1), 1).ToCharArray
                        Else
                            .Status4 = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        ' Rfu is written only in this layout and becomes two blanks when it is
                        ' Nothing.
                        If Not (Me.Rfu Is Nothing) Then
                            .Rfu = VBStrToHPStr(Me.Rfu.PadRight(2), 2).ToCharArray
                        Else
                            .Rfu = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                    End With
                    ReturnValue = sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' This line is reached only on success, because both Catch blocks rethrow.
            Return ReturnValue
        End Function

        ''' <summary>
        ''' Builds and returns a new value rather than filling the instance it is called on. Only
        ''' that instance's buffer is overwritten by the parse.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_EVALUATION
            ''' Loads this object with the values from the fixed length string
            Try
                Dim ReturnValue As D_EMP_EVALUATION = New D_EMP_EVALUATION
                Dim DataFormat As String = Trim(UCase(DataFormatString))
                If DataFormat = "QDBI" Then
                    ' The buffer is parsed first. Each later line wraps a fixed-width char array
                    ' in New String before handing it to the decoder that matches the encoder in
                    ' AsString.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ReturnValue.DiSsn = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                    ' Decodes with the same unsigned-number converter used for Ssn in both
                    ' layouts.
                    ReturnValue.Ssn = HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0)
                    ReturnValue.DiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                    ReturnValue.YrNo = LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                    ReturnValue.Position = HPUnsignedNumToVar(New String(sQDBIInt.Position), 0)
                    ReturnValue.PositionDesc = HPStrToVBStr(New String(sQDBIInt.PositionDesc))
                    ReturnValue.EvlDiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                    ' Ssn0, EvlSsn0 and Rfu are not assigned in this branch, so they keep their
                    ' defaults: 0, 0 and Nothing.
                    ReturnValue.EvlSsn = HPUnsignedNumToVar(New String(sQDBIInt.EvlSsn), 0)
                    ' Decodes with the numeric-date converter, the reverse of
                    ' VBDateToHPUnsignedNum in AsString.
                    ReturnValue.DateStamp = HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
                    ReturnValue.Rating = HPUnsignedNumToVar(New String(sQDBIInt.Rating), 0)
                    ReturnValue.Kind = HPStrToVBStr(New String(sQDBIInt.Kind))
                    ReturnValue.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                    ReturnValue.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    ' Both Rating and AuditTime are read back as unsigned numbers, matching how
                    ' the QDBI branch of AsString wrote them.
                    ReturnValue.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                    ReturnValue.EvrPositNo = HPStrToVBStr(New String(sQDBIInt.EvrPositNo))
                    ReturnValue.EvrPositName = HPStrToVBStr(New String(sQDBIInt.EvrPositName))
                    ReturnValue.Status1 = HPStrToVBStr(New String(sQDBIInt.Status1))
                    ReturnValue.Status2 = HPStrToVBStr(New String(sQDBIInt.Status2))
                    ReturnValue.Status3 = HPStrToVBStr(New String(sQDBIInt.Status3))
                    ReturnValue.Status4 = HPStrToVBStr(New String(sQDBIInt.Status4))
                    ' Date1 to Date4 use the same numeric decoding as DateStamp here, with no
                    ' prefix, unlike the HP branch below.
                    ReturnValue.Date1 = HPUnsignedNumToVBDate(New String(sQDBIInt.Date1))
                    ReturnValue.Date2 = HPUnsignedNumToVBDate(New String(sQDBIInt.Date2))
                    ReturnValue.Date3 = HPUnsignedNumToVBDate(New String(sQDBIInt.Date3))
                    ReturnValue.Date4 = HPUnsignedNumToVBDate(New String(sQDBIInt.Date4))
                Else
                    ' Parses the string into the HP buffer. The decoding then mirrors the HP
                    ' branch of AsString, field by field.
                    sHPInt = sHPInt.FromString(str)
                    ReturnValue.DiSsn = HPStrToVBStr(New String(sHPInt.DiSsn))
                    ReturnValue.Ssn0 = HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0)
                    ReturnValue.Ssn = HPUnsignedNumToVar(New String(sHPInt.Ssn), 0)
                    ReturnValue.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                    ReturnValue.YrNo = HPStrToVBStr(New String(sHPInt.YrNo))
                    ReturnValue.Position = HPUnsignedNumToVar(New String(sHPInt.Position), 0)
                    ReturnValue.PositionDesc = HPStrToVBStr(New String(sHPInt.PositionDesc))
                    ReturnValue.EvlDiNo = HPStrToVBStr(New String(sHPInt.EvlDiNo))
                    ReturnValue.EvlSsn0 = HPUnsignedNumToVar(New String(sHPInt.EvlSsn0), 0)
                    ReturnValue.EvlSsn = HPUnsignedNumToVar(New String(sHPInt.EvlSsn), 0)
                    ' The COMP decoders pair with VBDateToCOMP and VarToCOMP from AsString.
                    ReturnValue.DateStamp = COMPToVBDate(New String(sHPInt.DateStamp))
                    ReturnValue.Rating = COMPToVar(New String(sHPInt.Rating), 0)
                    ReturnValue.Kind = HPStrToVBStr(New String(sHPInt.Kind))
                    ReturnValue.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                    ReturnValue.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                    ReturnValue.AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)
                    ReturnValue.EvrPositNo = HPStrToVBStr(New String(sHPInt.EvrPositNo))
                    ReturnValue.EvrPositName = HPStrToVBStr(New String(sHPInt.EvrPositName))
                    ' The two leading zeros turn the six characters from VBDateToHPStr into an
                    ' eight-character string for the unsigned-number date decoder.
                    ReturnValue.Date1 = HPUnsignedNumToVBDate("00" & New String(sHPInt.Date1))
                    ReturnValue.Date2 = HPUnsignedNumToVBDate("00" & New String(sHPInt.Date2))
                    ReturnValue.Date3 = HPUnsignedNumToVBDate("00" & New String(sHPInt.Date3))
                    ReturnValue.Date4 = HPUnsignedNumToVBDate("00" & New String(sHPInt.Date4))
                    ReturnValue.Status1 = HPStrToVBStr(New String(sHPInt.Status1))
                    ReturnValue.Status2 = HPStrToVBStr(New String(sHPInt.Status2))
                    ReturnValue.Status3 = HPStrToVBStr(New String(sHPInt.Status3))
                    ReturnValue.Status4 = HPStrToVBStr(New String(sHPInt.Status4))
                    ' Rfu is read only here, which matches its HP-only encoding.
                    ReturnValue.Rfu = HPStrToVBStr(New String(sHPInt.Rfu))
                End If
                ' Returning inside the Try means any decoding failure above goes to the Catch,
                ' where it is reported and rethrown.
                Return ReturnValue
            Catch ex As Exception
                ' Handles errors the same way as AsString: shows a message box, then throws an
                ' ApplicationException whose message embeds the original text and stack trace.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" &
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" &
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Satisfies the interface by forwarding the format string to AsString for this instance.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ''' Given a retriever object, returns its values as a string in "HP System Data Format"
            ''' DataFormatString specifies the type of string to return.  Currently supported - "HP", "QDBI"
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Forwards to FromString. The returned structure is boxed to satisfy the interface's
        ''' return type.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ''' Given a string, parses it into the object
            Return FromString(str, DataFormatString)
        End Function

    End Structure

    '' END PERPAY.D_EMP_EVALUATION   '''
    ''''''''''''''''''''''''''''''''''''

End Class
