' Turns a pay deduction value into one of two fixed-width record strings, chosen by a format name.
' AsString trims and upper-cases the name. "QDBI" fills the shared QDBI structure, and any other
' name fills the shared HP structure. Each field is converted with a QSSHPNET helper before that
' structure produces the text. GetSize uses the same selection to report the chosen layout's
' unmanaged size, so both methods agree on which layout a name picks.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure PAY_DEDUCTIONS
        Implements IMasterfileRetriever
        Public Tag As Object
        ''' <summary>
        ''' Only the one-argument constructor creates this dictionary and Tag. A value made with
        ''' New() or left at its default holds Nothing in both, so callers must check before adding
        ''' entries.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' The argument is never read; it only selects this overload. Me.New() first resets every
        ''' field to its default, so all other members start at zero or Nothing and only Tag and
        ''' ExtraData get new objects.
        ''' </summary>
        Public Sub New(dummy As String)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''Initialize the ExtraData and Tag objects that are directly exposed to the public user''
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Me.New()
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' One HP buffer and one QDBI buffer are shared by every PAY_DEDUCTIONS value. AsString
        ''' overwrites the fields it sets in place and then serializes the buffer, so after a call
        ''' the buffer holds the last value formatted in that layout. GetSize measures these same
        ''' instances.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' Reports the unmanaged byte size of a layout. The format is trimmed and upper-cased first,
        ''' as AsString does, so "qdbi" or " qdbi" also selects QDBI, and anything else, including
        ''' Nothing, gives the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim ret As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the marshalled layout of the shared instance, so the
                    ' result is the record's byte count rather than the structure's managed size.
                    ret = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ret = Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If
            Return ret
        End Function
        ''' <summary>
        ''' Writes each field into the shared buffer for the chosen layout, then has that buffer
        ''' produce the string. Text fields are padded to their width, and Nothing becomes that many
        ''' spaces. For example, Freq "W" is sent as "W " and Nothing as two spaces. PadRight never
        ''' shortens, so a value longer than its width reaches the helper at full length.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim ret As String
            ' This is the same selection as GetSize. " qdbi" picks QDBI, while "HP", an empty
            ' string or Nothing falls to the HP branch.
            Dim formatString As String = Trim(UCase(DataFormatString))
            If formatString = "QDBI" Then
                Try
                    ' Unlike the HP layout, the QDBI layout has no Ssn0, DiNo or Rfu field, widens
                    ' AuditId to 8 characters and writes amounts with VarToQDBISignedNum.
                    With sQDBIInt
                        If DiSsn IsNot Nothing Then
                            ' DiSsn is the only QDBI field built with InflateString, at width 3
                            ' with "0" and False. The HP layout builds it with VBStrToHPStr at
                            ' width 2.
                            .DiSsn = CType(QSSHPNET.InflateString(DiSsn.PadRight(3), 3, "0", False), Char())
                        Else
                            ' A missing DiSsn goes to the same InflateString call as three spaces.
                            .DiSsn = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        ' Numeric fields have no Nothing check; Ssn is handed straight to the
                        ' converter with 9 and 0.
                        .Ssn = CType(QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0), Char())
                        If Freq IsNot Nothing Then
                            .Freq = CType(QSSHPNET.VBStrToHPStr(Freq.PadRight(2), 2), Char())
                        Else
                            .Freq = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If VdNo IsNot Nothing Then
                            .VdNo = CType(QSSHPNET.VBStrToHPStr(VdNo.PadRight(4), 4), Char())
                        Else
                            .VdNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' All six amount fields in this layout use VarToQDBISignedNum with 5 and
                        ' 2.
                        .EmpeAmount = CType(QSSHPNET.VarToQDBISignedNum(EmpeAmount, 5, 2), Char())
                        .EmprAmount = CType(QSSHPNET.VarToQDBISignedNum(EmprAmount, 5, 2), Char())
                        If IdentNo IsNot Nothing Then
                            .IdentNo = CType(QSSHPNET.VBStrToHPStr(IdentNo.PadRight(4), 4), Char())
                        Else
                            .IdentNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Subjectivity IsNot Nothing Then
                            .Subjectivity = CType(QSSHPNET.VBStrToHPStr(Subjectivity.PadRight(2), 2), Char())
                        Else
                            .Subjectivity = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        .LimitAmount = CType(QSSHPNET.VarToQDBISignedNum(LimitAmount, 5, 2), Char())
                        If Kind IsNot Nothing Then
                            ' The one-character fields Kind, Flag, DecBal and FlagRfu follow the
                            ' same pad-or-space rule at width 1, so Nothing becomes a single
                            ' space.
                            .Kind = CType(QSSHPNET.VBStrToHPStr(Kind.PadRight(1), 1), Char())
                        Else
                            .Kind = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Flag IsNot Nothing Then
                            .Flag = CType(QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1), Char())
                        Else
                            .Flag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        .BalAmount = CType(QSSHPNET.VarToQDBISignedNum(BalAmount, 5, 2), Char())
                        If AuditId IsNot Nothing Then
                            ' AuditId is padded to 8 characters here but to 4 in the HP layout, so
                            ' the two records give the same value different widths.
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' In this layout, AuditDate and AuditTime use the HP unsigned converters;
                        ' the HP layout uses VBDateToCOMP and VarToCOMP instead.
                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                        If Rule IsNot Nothing Then
                            .Rule = CType(QSSHPNET.VBStrToHPStr(Rule.PadRight(2), 2), Char())
                        Else
                            .Rule = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If DecBal IsNot Nothing Then
                            .DecBal = CType(QSSHPNET.VBStrToHPStr(DecBal.PadRight(1), 1), Char())
                        Else
                            .DecBal = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If FlagRfu IsNot Nothing Then
                            .FlagRfu = CType(QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(1), 1), Char())
                        Else
                            .FlagRfu = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        .MinAmount = CType(QSSHPNET.VarToQDBISignedNum(MinAmount, 5, 2), Char())
                        .MaxAmount = CType(QSSHPNET.VarToQDBISignedNum(MaxAmount, 5, 2), Char())
                        If Plan IsNot Nothing Then
                            .Plan = CType(QSSHPNET.VBStrToHPStr(Plan.PadRight(4), 4), Char())
                        Else
                            .Plan = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' DateStart and DateEnd go through VBDateToHPUnsignedNum in both layouts.
                        .DateStart = CType(QSSHPNET.VBDateToHPUnsignedNum(DateStart), Char())
                        .DateEnd = CType(QSSHPNET.VBDateToHPUnsignedNum(DateEnd), Char())
                    End With
                    ' The filled shared QDBI buffer produces the returned text.
                    ret = sQDBIInt.AsString()
                Catch ex As Exception
                    ' A failure in any converter or in serialization shows a message box and then
                    ' surfaces as an ApplicationException whose text carries the original message
                    ' and stack trace. No string is returned.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' The HP layout adds Ssn0, DiNo and a 30-character Rfu field, and writes
                    ' amounts with VarToCOMP3 instead of the QDBI signed converter.
                    With sHPInt
                        If DiSsn IsNot Nothing Then
                            .DiSsn = CType(QSSHPNET.VBStrToHPStr(DiSsn.PadRight(2), 2), Char())
                        Else
                            .DiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' Ssn0 takes no Nothing check and goes to the unsigned converter with 1
                        ' and 0, ahead of Ssn with 9 and 0.
                        .Ssn0 = CType(QSSHPNET.VarToHPUnsignedNum(Ssn0, 1, 0), Char())
                        .Ssn = CType(QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0), Char())
                        If DiNo IsNot Nothing Then
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                        Else
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Freq IsNot Nothing Then
                            .Freq = CType(QSSHPNET.VBStrToHPStr(Freq.PadRight(2), 2), Char())
                        Else
                            .Freq = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If VdNo IsNot Nothing Then
                            .VdNo = CType(QSSHPNET.VBStrToHPStr(VdNo.PadRight(4), 4), Char())
                        Else
                            .VdNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' All six amount fields here use VarToCOMP3 with the same 5 and 2 as the
                        ' QDBI side.
                        .EmpeAmount = CType(QSSHPNET.VarToCOMP3(EmpeAmount, 5, 2), Char())
                        .EmprAmount = CType(QSSHPNET.VarToCOMP3(EmprAmount, 5, 2), Char())
                        If IdentNo IsNot Nothing Then
                            .IdentNo = CType(QSSHPNET.VBStrToHPStr(IdentNo.PadRight(4), 4), Char())
                        Else
                            .IdentNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Subjectivity IsNot Nothing Then
                            .Subjectivity = CType(QSSHPNET.VBStrToHPStr(Subjectivity.PadRight(2), 2), Char())
                        Else
                            .Subjectivity = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        .LimitAmount = CType(QSSHPNET.VarToCOMP3(LimitAmount, 5, 2), Char())
                        If Kind IsNot Nothing Then
                            .Kind = CType(QSSHPNET.VBStrToHPStr(Kind.PadRight(1), 1), Char())
                        Else
                            .Kind = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Flag IsNot Nothing Then
                            .Flag = CType(QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1), Char())
                        Else
                            .Flag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        .BalAmount = CType(QSSHPNET.VarToCOMP3(BalAmount, 5, 2), Char())
                        If AuditId IsNot Nothing Then
                            ' AuditId is 4 characters wide in this layout, against 8 for QDBI.
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                        If Rule IsNot Nothing Then
                            .Rule = CType(QSSHPNET.VBStrToHPStr(Rule.PadRight(2), 2), Char())
                        Else
                            .Rule = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If DecBal IsNot Nothing Then
                            .DecBal = CType(QSSHPNET.VBStrToHPStr(DecBal.PadRight(1), 1), Char())
                        Else
                            .DecBal = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If FlagRfu IsNot Nothing Then
                            .FlagRfu = CType(QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(1), 1), Char())
                        Else
                            .FlagRfu = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        .MinAmount = CType(QSSHPNET.VarToCOMP3(MinAmount, 5, 2), Char())
                        .MaxAmount = CType(QSSHPNET.VarToCOMP3(MaxAmount, 5, 2), Char())
                        If Plan IsNot Nothing Then
                            .Plan = CType(QSSHPNET.VBStrToHPStr(Plan.PadRight(4), 4), Char())
                        Else
                            .Plan = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .DateStart = CType(QSSHPNET.VBDateToHPUnsignedNum(DateStart), Char())
                        .DateEnd = CType(QSSHPNET.VBDateToHPUnsignedNum(DateEnd), Char())
                        ' Rfu exists only in the HP layout; a missing value becomes 30 spaces.
                        If Rfu IsNot Nothing Then
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(Rfu.PadRight(30), 30), Char())
                        Else
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                    End With
                    ' The filled shared HP buffer produces the returned text.
                    ret = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If
            ' This line is reached only when the chosen branch succeeded, since each failure path
            ' throws.
            Return ret
        End Function
    End Structure
End Class
