' Turns one M_PAF_CODES record into fixed-width text in one of two layouts, chosen by a format
' name the caller passes in. AsString trims and upper-cases that name. "QDBI" fills the sQDBIInt
' member, and any other value fills sHPInt; the chosen member's own AsString then produces the
' returned text. Each text field is right-padded with spaces to its width, or replaced by all
' spaces when it is Nothing, and then converted through QSSHPNET, so a missing text field still
' yields a full-width slot. Any failure is first shown in a message box and then rethrown as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY


    Partial Public Structure M_PAF_CODES
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The upper bound is 2, so there are three entries, indexes 0 to 2, which AsString maps to
        ''' AddDesc_1 through AddDesc_3. Declaring the bound does not allocate the array, and
        ''' AsString indexes it directly. It must therefore be sized (for example ReDim AddDesc(2))
        ''' before the call, or the first index throws and the call ends in the Catch block.
        ''' </summary>
        <VBFixedArray(2), ArraySize(2)> Public AddDesc() As String 'PACODE-ADD-DESC
        ''' <summary>
        ''' Six entries, indexes 0 to 5, copied to FieldName_1 through FieldName_6 at 16 characters
        ''' each. The same allocation precondition as AddDesc applies.
        ''' </summary>
        <VBFixedArray(5), ArraySize(5)> Public FieldName() As String 'PACODE-FIELD-NAME
        ''' <summary>
        ''' Six entries, indexes 0 to 5, copied to PafTitle_1 through PafTitle_6 at 24 characters
        ''' each. This array must also be allocated to at least that size before AsString runs.
        ''' </summary>
        <VBFixedArray(5), ArraySize(5)> Public PafTitle() As String 'PACODE-PAF-TITLE

        ''' <summary>
        ''' Reads this structure's fields and overwrites sQDBIInt or sHPInt member by member, then
        ''' returns that member's text. Only the member matching the format is touched, and its
        ''' contents reflect the most recent call for that format.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim lDataFormatString As String
            ' Normalizing makes the match ignore case and surrounding spaces, so " qdbi " becomes
            ' "QDBI". A Nothing or empty argument never equals "QDBI", so it takes the Else layout
            ' like any other unrecognized name.
            lDataFormatString = Trim(UCase(DataFormatString))

            ' Only this exact name selects the sQDBIInt layout. An unknown format name raises no
            ' error; it silently gets the Else layout.
            If lDataFormatString = "QDBI" Then
                Try

                    ' Every member of sQDBIInt is assigned below, so no value from an earlier call
                    ' can survive into this output.
                    With sQDBIInt
                        If DiNo IsNot Nothing Then
                            ' DiNo is the one text field here that goes through InflateString with
                            ' width 3 and "0" as its third argument, instead of VBStrToHPStr. The
                            ' Else layout stores DiNo as 2 characters through VBStrToHPStr.
                            .DiNo = CType(QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False), Char())
                        Else
                            ' A Nothing DiNo becomes three spaces, so InflateString still receives
                            ' a value of the declared width.
                            .DiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If Code IsNot Nothing Then
                            ' PadRight pads but never shortens. For example, "AB" becomes "AB  "
                            ' for width 4, while a 6-character Code reaches VBStrToHPStr at full
                            ' length with 4 still passed as the target width.
                            .Code = CType(QSSHPNET.VBStrToHPStr(Code.PadRight(4), 4), Char())
                        Else
                            .Code = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Name IsNot Nothing Then
                            ' A Nothing Name is sent as 30 spaces. The record layout therefore
                            ' cannot tell a missing name from one that was deliberately blank.
                            .Name = CType(QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char())
                        Else
                            .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8), Char())
                        Else
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Each array slot is tested on its own. A partly filled AddDesc writes the
                        ' filled slots and 50 spaces for each slot that is Nothing.
                        If AddDesc(0) IsNot Nothing Then
                            .AddDesc_1 = CType(QSSHPNET.VBStrToHPStr(AddDesc(0).PadRight(50), 50), Char())
                        Else
                            .AddDesc_1 = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If AddDesc(1) IsNot Nothing Then
                            .AddDesc_2 = CType(QSSHPNET.VBStrToHPStr(AddDesc(1).PadRight(50), 50), Char())
                        Else
                            .AddDesc_2 = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If AddDesc(2) IsNot Nothing Then
                            .AddDesc_3 = CType(QSSHPNET.VBStrToHPStr(AddDesc(2).PadRight(50), 50), Char())
                        Else
                            .AddDesc_3 = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If BoardAgenda IsNot Nothing Then
                            .BoardAgenda = CType(QSSHPNET.VBStrToHPStr(BoardAgenda.PadRight(2), 2), Char())
                        Else
                            .BoardAgenda = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If PafCategory IsNot Nothing Then
                            .PafCategory = CType(QSSHPNET.VBStrToHPStr(PafCategory.PadRight(2), 2), Char())
                        Else
                            .PafCategory = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' The six FieldName slots map one-to-one onto FieldName_1 through
                        ' FieldName_6. Index n always lands in member n+1.
                        If FieldName(0) IsNot Nothing Then
                            .FieldName_1 = CType(QSSHPNET.VBStrToHPStr(FieldName(0).PadRight(16), 16), Char())
                        Else
                            .FieldName_1 = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        If FieldName(1) IsNot Nothing Then
                            .FieldName_2 = CType(QSSHPNET.VBStrToHPStr(FieldName(1).PadRight(16), 16), Char())
                        Else
                            .FieldName_2 = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        If FieldName(2) IsNot Nothing Then
                            .FieldName_3 = CType(QSSHPNET.VBStrToHPStr(FieldName(2).PadRight(16), 16), Char())
                        Else
                            .FieldName_3 = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        If FieldName(3) IsNot Nothing Then
                            .FieldName_4 = CType(QSSHPNET.VBStrToHPStr(FieldName(3).PadRight(16), 16), Char())
                        Else
                            .FieldName_4 = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        If FieldName(4) IsNot Nothing Then
                            .FieldName_5 = CType(QSSHPNET.VBStrToHPStr(FieldName(4).PadRight(16), 16), Char())
                        Else
                            .FieldName_5 = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        If FieldName(5) IsNot Nothing Then
                            .FieldName_6 = CType(QSSHPNET.VBStrToHPStr(FieldName(5).PadRight(16), 16), Char())
                        Else
                            .FieldName_6 = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        ' PafTitle follows the same pattern at 24 characters. Index 5 is read
                        ' unconditionally, so an array allocated with fewer than six entries fails
                        ' here.
                        If PafTitle(0) IsNot Nothing Then
                            .PafTitle_1 = CType(QSSHPNET.VBStrToHPStr(PafTitle(0).PadRight(24), 24), Char())
                        Else
                            .PafTitle_1 = CType(QSSHPNET.VBStrToHPStr(Space(24), 24), Char())
                        End If
                        If PafTitle(1) IsNot Nothing Then
                            .PafTitle_2 = CType(QSSHPNET.VBStrToHPStr(PafTitle(1).PadRight(24), 24), Char())
                        Else
                            .PafTitle_2 = CType(QSSHPNET.VBStrToHPStr(Space(24), 24), Char())
                        End If
                        If PafTitle(2) IsNot Nothing Then
                            .PafTitle_3 = CType(QSSHPNET.VBStrToHPStr(PafTitle(2).PadRight(24), 24), Char())
                        Else
                            .PafTitle_3 = CType(QSSHPNET.VBStrToHPStr(Space(24), 24), Char())
                        End If
                        If PafTitle(3) IsNot Nothing Then
                            .PafTitle_4 = CType(QSSHPNET.VBStrToHPStr(PafTitle(3).PadRight(24), 24), Char())
                        Else
                            .PafTitle_4 = CType(QSSHPNET.VBStrToHPStr(Space(24), 24), Char())
                        End If
                        If PafTitle(4) IsNot Nothing Then
                            .PafTitle_5 = CType(QSSHPNET.VBStrToHPStr(PafTitle(4).PadRight(24), 24), Char())
                        Else
                            .PafTitle_5 = CType(QSSHPNET.VBStrToHPStr(Space(24), 24), Char())
                        End If
                        If PafTitle(5) IsNot Nothing Then
                            .PafTitle_6 = CType(QSSHPNET.VBStrToHPStr(PafTitle(5).PadRight(24), 24), Char())
                        Else
                            .PafTitle_6 = CType(QSSHPNET.VBStrToHPStr(Space(24), 24), Char())
                        End If
                        ' AuditId is 8 characters in this layout but only 4 in the Else layout.
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' AuditDate and AuditTime have no Nothing test; whatever they hold is
                        ' passed directly to the converters. AuditTime gets the arguments 8 and 0
                        ' in both layouts; only the converter differs.
                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                        ' The flag fields are one character wide. An empty string "" pads to " ",
                        ' the same result as Nothing.
                        If JhFlag IsNot Nothing Then
                            .JhFlag = CType(QSSHPNET.VBStrToHPStr(JhFlag.PadRight(1), 1), Char())
                        Else
                            .JhFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If JhTypeFlag IsNot Nothing Then
                            .JhTypeFlag = CType(QSSHPNET.VBStrToHPStr(JhTypeFlag.PadRight(1), 1), Char())
                        Else
                            .JhTypeFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' The returned text is whatever sQDBIInt.AsString builds from the members
                        ' just set. This method adds no separators or padding of its own.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The box shows the class, structure, message and stack trace. Execution waits
                    ' until the user closes it, and only then is the exception raised.
                    MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_PAF_CODES" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The original exception is carried only as text in the message, not as
                    ' InnerException. Callers catching ApplicationException therefore see its
                    ' type-less message and stack trace flattened into one string.
                    Throw New ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_PAF_CODES" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try

                    ' Same field order and padding rules as the QDBI branch. The differences are
                    ' DiNo (2 characters via VBStrToHPStr), AuditId (4 characters) and the COMP
                    ' converters for the audit date and time.
                    With sHPInt
                        If DiNo IsNot Nothing Then
                            ' Two characters here versus three in the QDBI layout. A 3-character
                            ' DiNo is not shortened by PadRight(2) and reaches VBStrToHPStr with
                            ' width 2.
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                        Else
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Code IsNot Nothing Then
                            .Code = CType(QSSHPNET.VBStrToHPStr(Code.PadRight(4), 4), Char())
                        Else
                            .Code = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Name IsNot Nothing Then
                            .Name = CType(QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char())
                        Else
                            .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8), Char())
                        Else
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If AddDesc(0) IsNot Nothing Then
                            .AddDesc_1 = CType(QSSHPNET.VBStrToHPStr(AddDesc(0).PadRight(50), 50), Char())
                        Else
                            .AddDesc_1 = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If AddDesc(1) IsNot Nothing Then
                            .AddDesc_2 = CType(QSSHPNET.VBStrToHPStr(AddDesc(1).PadRight(50), 50), Char())
                        Else
                            .AddDesc_2 = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If AddDesc(2) IsNot Nothing Then
                            .AddDesc_3 = CType(QSSHPNET.VBStrToHPStr(AddDesc(2).PadRight(50), 50), Char())
                        Else
                            .AddDesc_3 = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If BoardAgenda IsNot Nothing Then
                            .BoardAgenda = CType(QSSHPNET.VBStrToHPStr(BoardAgenda.PadRight(2), 2), Char())
                        Else
                            .BoardAgenda = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If PafCategory IsNot Nothing Then
                            .PafCategory = CType(QSSHPNET.VBStrToHPStr(PafCategory.PadRight(2), 2), Char())
                        Else
                            .PafCategory = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If FieldName(0) IsNot Nothing Then
                            .FieldName_1 = CType(QSSHPNET.VBStrToHPStr(FieldName(0).PadRight(16), 16), Char())
                        Else
                            .FieldName_1 = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        If FieldName(1) IsNot Nothing Then
                            .FieldName_2 = CType(QSSHPNET.VBStrToHPStr(FieldName(1).PadRight(16), 16), Char())
                        Else
                            .FieldName_2 = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        If FieldName(2) IsNot Nothing Then
                            .FieldName_3 = CType(QSSHPNET.VBStrToHPStr(FieldName(2).PadRight(16), 16), Char())
                        Else
                            .FieldName_3 = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        If FieldName(3) IsNot Nothing Then
                            .FieldName_4 = CType(QSSHPNET.VBStrToHPStr(FieldName(3).PadRight(16), 16), Char())
                        Else
                            .FieldName_4 = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        If FieldName(4) IsNot Nothing Then
                            .FieldName_5 = CType(QSSHPNET.VBStrToHPStr(FieldName(4).PadRight(16), 16), Char())
                        Else
                            .FieldName_5 = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        If FieldName(5) IsNot Nothing Then
                            .FieldName_6 = CType(QSSHPNET.VBStrToHPStr(FieldName(5).PadRight(16), 16), Char())
                        Else
                            .FieldName_6 = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        If PafTitle(0) IsNot Nothing Then
                            .PafTitle_1 = CType(QSSHPNET.VBStrToHPStr(PafTitle(0).PadRight(24), 24), Char())
                        Else
                            .PafTitle_1 = CType(QSSHPNET.VBStrToHPStr(Space(24), 24), Char())
                        End If
                        If PafTitle(1) IsNot Nothing Then
                            .PafTitle_2 = CType(QSSHPNET.VBStrToHPStr(PafTitle(1).PadRight(24), 24), Char())
                        Else
                            .PafTitle_2 = CType(QSSHPNET.VBStrToHPStr(Space(24), 24), Char())
                        End If
                        If PafTitle(2) IsNot Nothing Then
                            .PafTitle_3 = CType(QSSHPNET.VBStrToHPStr(PafTitle(2).PadRight(24), 24), Char())
                        Else
                            .PafTitle_3 = CType(QSSHPNET.VBStrToHPStr(Space(24), 24), Char())
                        End If
                        If PafTitle(3) IsNot Nothing Then
                            .PafTitle_4 = CType(QSSHPNET.VBStrToHPStr(PafTitle(3).PadRight(24), 24), Char())
                        Else
                            .PafTitle_4 = CType(QSSHPNET.VBStrToHPStr(Space(24), 24), Char())
                        End If
                        If PafTitle(4) IsNot Nothing Then
                            .PafTitle_5 = CType(QSSHPNET.VBStrToHPStr(PafTitle(4).PadRight(24), 24), Char())
                        Else
                            .PafTitle_5 = CType(QSSHPNET.VBStrToHPStr(Space(24), 24), Char())
                        End If
                        If PafTitle(5) IsNot Nothing Then
                            .PafTitle_6 = CType(QSSHPNET.VBStrToHPStr(PafTitle(5).PadRight(24), 24), Char())
                        Else
                            .PafTitle_6 = CType(QSSHPNET.VBStrToHPStr(Space(24), 24), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            ' Four characters in this layout. An 8-character AuditId, which fits
                            ' the QDBI layout exactly, arrives here at full length with 4 passed
                            ' as the width.
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' The AuditDate and AuditTime inputs are the same as in the QDBI branch,
                        ' but here they are encoded with VBDateToCOMP and VarToCOMP instead of the
                        ' HPUnsignedNum converters.
                        .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                        ' The 8 and 0 arguments match the QDBI branch, so a change to AuditTime's
                        ' size has to be made in both places.
                        .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                        If JhFlag IsNot Nothing Then
                            .JhFlag = CType(QSSHPNET.VBStrToHPStr(JhFlag.PadRight(1), 1), Char())
                        Else
                            .JhFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If JhTypeFlag IsNot Nothing Then
                            .JhTypeFlag = CType(QSSHPNET.VBStrToHPStr(JhTypeFlag.PadRight(1), 1), Char())
                        Else
                            .JhTypeFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' The result is built by sHPInt.AsString from the members assigned above.
                        ' As in the QDBI branch, nothing is appended here.
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' The message and rethrow are identical to the QDBI branch, so the text alone
                    ' does not show which layout was being built when the error occurred.
                    MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_PAF_CODES" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_PAF_CODES" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
    End Structure
End Class
