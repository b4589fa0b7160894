' Builds a fixed-width record string from this structure's members, in one of two layouts that the
' caller picks by format name. AsString normalizes the name. "QDBI" fills the sQDBIInt record; any
' other value fills the sHPInt record. Each text member is padded to its field width, converted by
' a QSSHPNET helper, cast to Char() and stored in the chosen record, whose own AsString then gives
' the result. Both records are fields of this structure, so each call rewrites the fields it sets
' in one of them. Any failure shows a message box and is then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY


    Partial Public Structure D_REQ_PRESET
        Implements IMasterfileRetriever
        'XX{ Start style VB string
        'XX} End style VB string

        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Holds the normalized format name, which is the only input that selects the branch.
            Dim DataFmt As String

            ' Upper-casing and trimming make the test ignore case and surrounding blanks, so "
            ' qdbi " becomes "QDBI" and takes the first branch.
            DataFmt = Trim(UCase(DataFormatString))
            ' Only an exact "QDBI" after normalizing selects this layout; every other string, an
            ' empty one included, falls through to the HP layout below.
            If DataFmt = "QDBI" Then
                ' Every conversion in this layout runs inside one Try, so a failure on any field
                ' abandons the whole record string.
                Try
                    ' Inside this With, unqualified names read this structure's own members and
                    ' dotted names write sQDBIInt's fields. Because sQDBIInt is a field rather
                    ' than a local copy, the writes land in it, and the sQDBIInt.AsString call
                    ' after these steps sees them.
                    With sQDBIInt
                        'XX} Start QDBI Inflates
                        If (PatRpDi Is Nothing) Then
                            ' This is the only field built with InflateString, with width 3 and a
                            ' "0" argument, rather than VBStrToHPStr. A Nothing member is replaced
                            ' by three spaces so the helper still gets a full-width input.
                            .PatRpDi = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        Else
                            ' PadRight only lengthens, so "7" is passed as "7  " while a value
                            ' longer than 3 characters reaches the helper unshortened, together
                            ' with the width 3.
                            .PatRpDi = CType(QSSHPNET.InflateString(PatRpDi.PadRight(3), 3, "0", False), Char())
                        End If
                        ' Each member is tested for Nothing first, because calling PadRight on
                        ' Nothing would throw a NullReferenceException and abort the whole record.
                        If (PatRpCode Is Nothing) Then
                            ' An unset code becomes eight spaces, so the field keeps its fixed
                            ' width of 8.
                            .PatRpCode = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            ' For example, "AB" is padded to "AB" plus six spaces before
                            ' VBStrToHPStr receives it with width 8.
                            .PatRpCode = CType(QSSHPNET.VBStrToHPStr(PatRpCode.PadRight(8), 8), Char())
                        End If
                        ' The ten request slots follow one pattern: each PatRpReqN field is 8 wide
                        ' and its PatRpReqTypeN field is 2 wide, and each pair is handled in the
                        ' same order as the record's fields.
                        If (PatRpReq1 Is Nothing) Then
                            .PatRpReq1 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq1 = CType(QSSHPNET.VBStrToHPStr(PatRpReq1.PadRight(8), 8), Char())
                        End If
                        ' Type fields are 2 wide, so "A" is sent as "A " and Nothing as two
                        ' spaces.
                        If (PatRpReqType1 Is Nothing) Then
                            .PatRpReqType1 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType1 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType1.PadRight(2), 2), Char())
                        End If
                        If (PatRpReq2 Is Nothing) Then
                            .PatRpReq2 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq2 = CType(QSSHPNET.VBStrToHPStr(PatRpReq2.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType2 Is Nothing) Then
                            .PatRpReqType2 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType2 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType2.PadRight(2), 2), Char())
                        End If
                        If (PatRpReq3 Is Nothing) Then
                            .PatRpReq3 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq3 = CType(QSSHPNET.VBStrToHPStr(PatRpReq3.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType3 Is Nothing) Then
                            .PatRpReqType3 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType3 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType3.PadRight(2), 2), Char())
                        End If
                        ' Slot 4 repeats the 8-wide request and 2-wide type handling. An unset
                        ' slot still occupies its full width as blanks rather than being dropped.
                        If (PatRpReq4 Is Nothing) Then
                            .PatRpReq4 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq4 = CType(QSSHPNET.VBStrToHPStr(PatRpReq4.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType4 Is Nothing) Then
                            .PatRpReqType4 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType4 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType4.PadRight(2), 2), Char())
                        End If
                        If (PatRpReq5 Is Nothing) Then
                            .PatRpReq5 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq5 = CType(QSSHPNET.VBStrToHPStr(PatRpReq5.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType5 Is Nothing) Then
                            .PatRpReqType5 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType5 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType5.PadRight(2), 2), Char())
                        End If
                        ' Slot 6 follows the same blank-filling, so positions after it in the
                        ' record do not shift when earlier slots are empty.
                        If (PatRpReq6 Is Nothing) Then
                            .PatRpReq6 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq6 = CType(QSSHPNET.VBStrToHPStr(PatRpReq6.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType6 Is Nothing) Then
                            .PatRpReqType6 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType6 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType6.PadRight(2), 2), Char())
                        End If
                        If (PatRpReq7 Is Nothing) Then
                            .PatRpReq7 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq7 = CType(QSSHPNET.VBStrToHPStr(PatRpReq7.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType7 Is Nothing) Then
                            .PatRpReqType7 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType7 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType7.PadRight(2), 2), Char())
                        End If
                        If (PatRpReq8 Is Nothing) Then
                            .PatRpReq8 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq8 = CType(QSSHPNET.VBStrToHPStr(PatRpReq8.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType8 Is Nothing) Then
                            .PatRpReqType8 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType8 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType8.PadRight(2), 2), Char())
                        End If
                        If (PatRpReq9 Is Nothing) Then
                            .PatRpReq9 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq9 = CType(QSSHPNET.VBStrToHPStr(PatRpReq9.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType9 Is Nothing) Then
                            .PatRpReqType9 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType9 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType9.PadRight(2), 2), Char())
                        End If
                        ' Slot 10 is the last request slot. It uses the same 8-wide request field
                        ' as slots 1 to 9.
                        If (PatRpReq10 Is Nothing) Then
                            .PatRpReq10 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq10 = CType(QSSHPNET.VBStrToHPStr(PatRpReq10.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType10 Is Nothing) Then
                            .PatRpReqType10 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType10 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType10.PadRight(2), 2), Char())
                        End If
                        ' In this layout the audit id is 8 wide, unlike the 4-wide field in the HP
                        ' layout below.
                        If (PatRpAuditId Is Nothing) Then
                            .PatRpAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpAuditId = CType(QSSHPNET.VBStrToHPStr(PatRpAuditId.PadRight(8), 8), Char())
                        End If
                        ' The date has no Nothing guard. The value goes straight to
                        ' VBDateToHPUnsignedNum, so how an unset date is encoded is left to that
                        ' helper.
                        .PatRpAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(PatRpAuditDate), Char())
                        ' The time is converted with the arguments 8 and 0, the same ones the HP
                        ' layout passes to VarToCOMP.
                        .PatRpAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(PatRpAuditTime, 8, 0), Char())
                        'XX} End QDBI Inflates
                        Return (sQDBIInt.AsString)
                    End With
                Catch ex As Exception
                    ' MsgBox blocks until the user dismisses it, so the rethrow below only happens
                    ' after that. The text names the class and structure so the layout's source
                    ' can be found.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" + _
                    ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' Callers always get an ApplicationException whatever the original exception
                    ' type was. The original message and stack trace travel only as text inside
                    ' its message.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" + _
                    ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                ' This is the HP layout, taken for every format name other than "QDBI". It has the
                ' same Try structure and error handling as the first branch.
                Try
                    ' As in the first branch, dotted names write sHPInt's fields in place, and
                    ' unqualified names read this structure's members.
                    With sHPInt
                        'XX} Start hp Inflates
                        If (PatRpDi Is Nothing) Then
                            ' Here PatRpDi is a 2-wide field built with VBStrToHPStr, not the
                            ' 3-wide InflateString field of the QDBI layout. The same value
                            ' therefore produces different field contents in the two layouts.
                            .PatRpDi = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            ' For example, "7" is passed as "7 "; a Nothing member is replaced by
                            ' two spaces in the line above.
                            .PatRpDi = CType(QSSHPNET.VBStrToHPStr(PatRpDi.PadRight(2), 2), Char())
                        End If
                        ' The Nothing guard here has the same purpose as in the first branch:
                        ' PadRight must never be called on Nothing.
                        If (PatRpCode Is Nothing) Then
                            .PatRpCode = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpCode = CType(QSSHPNET.VBStrToHPStr(PatRpCode.PadRight(8), 8), Char())
                        End If
                        ' The request and type slots in this layout use the same 8 and 2 widths as
                        ' the QDBI layout.
                        If (PatRpReq1 Is Nothing) Then
                            .PatRpReq1 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq1 = CType(QSSHPNET.VBStrToHPStr(PatRpReq1.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType1 Is Nothing) Then
                            .PatRpReqType1 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType1 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType1.PadRight(2), 2), Char())
                        End If
                        If (PatRpReq2 Is Nothing) Then
                            .PatRpReq2 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq2 = CType(QSSHPNET.VBStrToHPStr(PatRpReq2.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType2 Is Nothing) Then
                            .PatRpReqType2 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType2 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType2.PadRight(2), 2), Char())
                        End If
                        If (PatRpReq3 Is Nothing) Then
                            .PatRpReq3 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq3 = CType(QSSHPNET.VBStrToHPStr(PatRpReq3.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType3 Is Nothing) Then
                            .PatRpReqType3 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType3 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType3.PadRight(2), 2), Char())
                        End If
                        ' Slot 4 matches its QDBI counterpart, so only the PatRpDi, audit id, date
                        ' and time fields differ between the two layouts.
                        If (PatRpReq4 Is Nothing) Then
                            .PatRpReq4 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq4 = CType(QSSHPNET.VBStrToHPStr(PatRpReq4.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType4 Is Nothing) Then
                            .PatRpReqType4 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType4 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType4.PadRight(2), 2), Char())
                        End If
                        If (PatRpReq5 Is Nothing) Then
                            .PatRpReq5 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq5 = CType(QSSHPNET.VBStrToHPStr(PatRpReq5.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType5 Is Nothing) Then
                            .PatRpReqType5 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType5 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType5.PadRight(2), 2), Char())
                        End If
                        If (PatRpReq6 Is Nothing) Then
                            .PatRpReq6 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq6 = CType(QSSHPNET.VBStrToHPStr(PatRpReq6.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType6 Is Nothing) Then
                            .PatRpReqType6 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType6 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType6.PadRight(2), 2), Char())
                        End If
                        ' Slot 7 continues the fixed pattern. Its position in the record depends
                        ' on every earlier field keeping its full width.
                        If (PatRpReq7 Is Nothing) Then
                            .PatRpReq7 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq7 = CType(QSSHPNET.VBStrToHPStr(PatRpReq7.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType7 Is Nothing) Then
                            .PatRpReqType7 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType7 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType7.PadRight(2), 2), Char())
                        End If
                        If (PatRpReq8 Is Nothing) Then
                            .PatRpReq8 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq8 = CType(QSSHPNET.VBStrToHPStr(PatRpReq8.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType8 Is Nothing) Then
                            .PatRpReqType8 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType8 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType8.PadRight(2), 2), Char())
                        End If
                        If (PatRpReq9 Is Nothing) Then
                            .PatRpReq9 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq9 = CType(QSSHPNET.VBStrToHPStr(PatRpReq9.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType9 Is Nothing) Then
                            .PatRpReqType9 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType9 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType9.PadRight(2), 2), Char())
                        End If
                        ' This is the last request slot in this layout; the audit fields follow
                        ' it.
                        If (PatRpReq10 Is Nothing) Then
                            .PatRpReq10 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PatRpReq10 = CType(QSSHPNET.VBStrToHPStr(PatRpReq10.PadRight(8), 8), Char())
                        End If
                        If (PatRpReqType10 Is Nothing) Then
                            .PatRpReqType10 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PatRpReqType10 = CType(QSSHPNET.VBStrToHPStr(PatRpReqType10.PadRight(2), 2), Char())
                        End If
                        ' Here the audit id is only 4 wide, so an unset id becomes four spaces
                        ' rather than the QDBI layout's eight.
                        If (PatRpAuditId Is Nothing) Then
                            .PatRpAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        Else
                            ' PadRight(4) does not shorten, so an id longer than 4 characters,
                            ' such as an 8-character value that fits the QDBI layout, reaches
                            ' VBStrToHPStr at full length with width 4.
                            .PatRpAuditId = CType(QSSHPNET.VBStrToHPStr(PatRpAuditId.PadRight(4), 4), Char())
                        End If
                        ' This layout stores the date through VBDateToCOMP instead of the
                        ' unsigned-number converter. As in the first branch, there is no Nothing
                        ' guard on the date.
                        .PatRpAuditDate = CType(QSSHPNET.VBDateToCOMP(PatRpAuditDate), Char())
                        ' The time uses VarToCOMP with the same 8 and 0 arguments as the first
                        ' branch, so only the converter differs between the layouts.
                        .PatRpAuditTime = CType(QSSHPNET.VarToCOMP(PatRpAuditTime, 8, 0), Char())
                        'XX} End hp Inflates
                        Return (sHPInt.AsString)
                    End With
                Catch ex As Exception
                    ' This has the same blocking message as the first branch, with the same
                    ' wording, so the text alone does not show which layout failed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" + _
                    ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' The exception is rethrown as an ApplicationException, exactly as in the QDBI
                    ' branch; no partially filled string is returned.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" + _
                    ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

End Class
