' Holds one account record as plain .NET fields and turns it into a fixed-width record string in
' one of two layouts, QDBI or HP, chosen by a format name. AsString copies each field into one of
' two shared marshalled buffers, padding and converting it with QSSHPNET helpers, then returns
' that buffer's own AsString. GetSize reports the unmanaged size of the same buffers through
' Marshal.SizeOf. Instances must be made with the one-argument constructor, since AsString reads
' ten Flag slots that only the constructor allocates. Both buffers are Shared, so every instance
' writes into the same pair and each call overwrites what the last one left.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase


Partial Public Class BDEVOL

    Partial Public Structure D_ACCOUNT
        Implements IMasterfileRetriever

        'property tags
        Public Tag As Object
        ''' <summary>
        ''' Tag and ExtraData are created by the constructor but are never written to either buffer,
        ''' so values kept here do not reach the record string.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean
        Public DiNo As String
        Public YrNo As String
        Public Acctclass As String
        ''' <summary>
        ''' DiNo2, YrNo2, PseudoDi and PseudoYr are copied only into the HP layout; the QDBI branch
        ''' of AsString leaves them out.
        ''' </summary>
        Public DiNo2 As String
        Public YrNo2 As String
        Public PseudoDi As String
        Public PseudoYr As String
        Public PseudoCode As String
        Public Desc As String
        Public Status1 As String
        Public Status2 As String
        Public StateCode As String
        Public SourceId As String
        Public AuditId As String
        ''' <summary>
        ''' AuditDate and AuditTime are value types, so unlike the string fields they need no
        ''' Nothing check; a default Date and a zero time are converted as they stand.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer

        'dimension the buffers
        Private Shared sHPInt As HPStruct = New HPStruct
        ''' <summary>
        ''' There is one buffer per layout, shared by all D_ACCOUNT values. AsString refills every
        ''' field of the chosen buffer before reading it back, so the buffer holds whatever record
        ''' was last written in that layout.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' A structure cannot declare a parameterless constructor, so this one takes an argument
        ''' that it never reads. It gives the reference fields their values; a D_ACCOUNT made with
        ''' New D_ACCOUNT() has Flag as Nothing, and AsString then fails on Flag(0) and rethrows.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim Flag(9) makes ten slots, indexes 0 to 9, which AsString maps to Flag_1 through
            ' Flag_10; the slots start as Nothing and are written out as single spaces until set.
            ReDim Flag(9)
        End Sub

        ''' <summary>
        ''' Returns Marshal.SizeOf of the shared QDBI buffer, or of the HP buffer for any other
        ''' name. It reads no instance data, so it can be called without a D_ACCOUNT.
        ''' </summary>
        Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim ReturnSize As Integer

            ' As in AsString, this name is trimmed and upper-cased before the comparison. Any
            ' other value, including Nothing, gives the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ReturnSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' A failure is first shown in a message box and then rethrown as an
                    ' ApplicationException that carries the original message and stack trace as
                    ' text; the original exception object is not attached.
                    MsgBox("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ReturnSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            Return ReturnSize

        End Function

        ''' <summary>
        ''' Fills one shared buffer field by field and returns its AsString. Each string field is
        ''' padded on the right to its layout width before conversion, and Nothing becomes that many
        ''' spaces, so a missing value and a blank one give the same output. For example, Desc
        ''' "CASH" is passed as CASH plus 26 spaces, and a Nothing Desc as 30 spaces.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim sReturn As String
            Dim DataFormat As String

            DataFormat = Trim(UCase(DataFormatString))
            If DataFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' QDBI keeps three characters of DiNo and passes them through
                        ' InflateString with "0" as its fill argument, where HP keeps two
                        ' characters with plain VBStrToHPStr.
                        If DiNo IsNot Nothing Then .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False) Else .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' The year goes through VBStrToQDBIYear as a four-character value with the
                        ' "XXXX" argument rather than as a plain string; HP stores YrNo as two
                        ' characters.
                        If YrNo IsNot Nothing Then .YrNo = QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX") Else .YrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        ' Several QDBI widths differ from HP: Acctclass is 50 against 40,
                        ' PseudoCode 24 against 12 and AuditId 8 against 4. Desc, Status1,
                        ' Status2, StateCode and SourceId have the same widths in both layouts.
                        If Acctclass IsNot Nothing Then .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50) Else .Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        If PseudoCode IsNot Nothing Then .PseudoCode = QSSHPNET.VBStrToHPStr(PseudoCode.PadRight(24), 24) Else .PseudoCode = QSSHPNET.VBStrToHPStr(Space(24), 24)
                        If Desc IsNot Nothing Then .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30) Else .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Status1 IsNot Nothing Then .Status1 = QSSHPNET.VBStrToHPStr(Status1.PadRight(1), 1) Else .Status1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Status2 IsNot Nothing Then .Status2 = QSSHPNET.VBStrToHPStr(Status2.PadRight(1), 1) Else .Status2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If StateCode IsNot Nothing Then .StateCode = QSSHPNET.VBStrToHPStr(StateCode.PadRight(40), 40) Else .StateCode = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        If SourceId IsNot Nothing Then .SourceId = QSSHPNET.VBStrToHPStr(SourceId.PadRight(8), 8) Else .SourceId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' Date and time use the unsigned-number converters here but the COMP
                        ' converters in the HP branch, with the same 8 and 0 arguments for
                        ' AuditTime in both.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        ' Flag(0) to Flag(9) fill Flag_1 to Flag_10 in order, one character each,
                        ' and a Nothing slot is written as a space.
                        If Flag(0) IsNot Nothing Then .Flag_1 = QSSHPNET.VBStrToHPStr(Flag(0).PadRight(1), 1) Else .Flag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(1) IsNot Nothing Then .Flag_2 = QSSHPNET.VBStrToHPStr(Flag(1).PadRight(1), 1) Else .Flag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(2) IsNot Nothing Then .Flag_3 = QSSHPNET.VBStrToHPStr(Flag(2).PadRight(1), 1) Else .Flag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(3) IsNot Nothing Then .Flag_4 = QSSHPNET.VBStrToHPStr(Flag(3).PadRight(1), 1) Else .Flag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(4) IsNot Nothing Then .Flag_5 = QSSHPNET.VBStrToHPStr(Flag(4).PadRight(1), 1) Else .Flag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(5) IsNot Nothing Then .Flag_6 = QSSHPNET.VBStrToHPStr(Flag(5).PadRight(1), 1) Else .Flag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(6) IsNot Nothing Then .Flag_7 = QSSHPNET.VBStrToHPStr(Flag(6).PadRight(1), 1) Else .Flag_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(7) IsNot Nothing Then .Flag_8 = QSSHPNET.VBStrToHPStr(Flag(7).PadRight(1), 1) Else .Flag_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(8) IsNot Nothing Then .Flag_9 = QSSHPNET.VBStrToHPStr(Flag(8).PadRight(1), 1) Else .Flag_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(9) IsNot Nothing Then .Flag_10 = QSSHPNET.VBStrToHPStr(Flag(9).PadRight(1), 1) Else .Flag_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        ' The returned text comes from the buffer's own AsString, read only after
                        ' every field above has been set from this record.
                        sReturn = sQDBIInt.AsString
                    End With

                Catch ex As Exception
                    ' Both branches report failures the same way, so a caller gets an
                    ' ApplicationException whichever layout was requested.
                    MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else
                Try
                    With sHPInt
                        ' In the HP branch every field, including the four that QDBI omits, is
                        ' written as a padded string except AuditDate and AuditTime.
                        If DiNo IsNot Nothing Then .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2) Else .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If YrNo IsNot Nothing Then .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2) Else .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Acctclass IsNot Nothing Then .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40) Else .Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        If DiNo2 IsNot Nothing Then .DiNo2 = QSSHPNET.VBStrToHPStr(DiNo2.PadRight(2), 2) Else .DiNo2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If YrNo2 IsNot Nothing Then .YrNo2 = QSSHPNET.VBStrToHPStr(YrNo2.PadRight(2), 2) Else .YrNo2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If PseudoDi IsNot Nothing Then .PseudoDi = QSSHPNET.VBStrToHPStr(PseudoDi.PadRight(2), 2) Else .PseudoDi = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If PseudoYr IsNot Nothing Then .PseudoYr = QSSHPNET.VBStrToHPStr(PseudoYr.PadRight(2), 2) Else .PseudoYr = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If PseudoCode IsNot Nothing Then .PseudoCode = QSSHPNET.VBStrToHPStr(PseudoCode.PadRight(12), 12) Else .PseudoCode = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        If Desc IsNot Nothing Then .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30) Else .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Status1 IsNot Nothing Then .Status1 = QSSHPNET.VBStrToHPStr(Status1.PadRight(1), 1) Else .Status1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Status2 IsNot Nothing Then .Status2 = QSSHPNET.VBStrToHPStr(Status2.PadRight(1), 1) Else .Status2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If StateCode IsNot Nothing Then .StateCode = QSSHPNET.VBStrToHPStr(StateCode.PadRight(40), 40) Else .StateCode = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        If SourceId IsNot Nothing Then .SourceId = QSSHPNET.VBStrToHPStr(SourceId.PadRight(8), 8) Else .SourceId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' AuditId is four characters here against eight in the QDBI layout.
                        If AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        If Flag(0) IsNot Nothing Then .Flag_1 = QSSHPNET.VBStrToHPStr(Flag(0).PadRight(1), 1) Else .Flag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(1) IsNot Nothing Then .Flag_2 = QSSHPNET.VBStrToHPStr(Flag(1).PadRight(1), 1) Else .Flag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(2) IsNot Nothing Then .Flag_3 = QSSHPNET.VBStrToHPStr(Flag(2).PadRight(1), 1) Else .Flag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(3) IsNot Nothing Then .Flag_4 = QSSHPNET.VBStrToHPStr(Flag(3).PadRight(1), 1) Else .Flag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(4) IsNot Nothing Then .Flag_5 = QSSHPNET.VBStrToHPStr(Flag(4).PadRight(1), 1) Else .Flag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(5) IsNot Nothing Then .Flag_6 = QSSHPNET.VBStrToHPStr(Flag(5).PadRight(1), 1) Else .Flag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(6) IsNot Nothing Then .Flag_7 = QSSHPNET.VBStrToHPStr(Flag(6).PadRight(1), 1) Else .Flag_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(7) IsNot Nothing Then .Flag_8 = QSSHPNET.VBStrToHPStr(Flag(7).PadRight(1), 1) Else .Flag_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(8) IsNot Nothing Then .Flag_9 = QSSHPNET.VBStrToHPStr(Flag(8).PadRight(1), 1) Else .Flag_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Flag(9) IsNot Nothing Then .Flag_10 = QSSHPNET.VBStrToHPStr(Flag(9).PadRight(1), 1) Else .Flag_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        sReturn = sHPInt.AsString
                    End With

                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

            ' This line is reached only when the chosen branch finished without error, because
            ' every failure is rethrown, so sReturn has always been assigned by this point.
            Return sReturn

        End Function

    End Structure

End Class
