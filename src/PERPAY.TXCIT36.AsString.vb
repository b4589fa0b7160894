Option Strict Off
Option Explicit On

Imports System
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    'Structure of TXCIT36 containing current effective date and rate as well as
    'rates by withholding exemptions of current effective date.  This structure
    'will link to the ADP tax tables on the file RMFTXTBL.
    Partial Public Structure TXCIT36
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds one fixed-width record from this structure in the layout named by
        ''' DataFormatString. Each field is converted into sQDBIInt or sHPInt, and that structure's
        ''' AsString produces the text. Any failure is shown in a message box and then raised again
        ''' as an ApplicationException.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            'If DataFormatString is uppercase QDBI then store as QDBI format.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' The test trims and upper-cases DataFormatString before it compares, so " qdbi "
                ' or "Qdbi" selects this branch. Any other value, such as "COMP", "HP", an empty
                ' string or Nothing, falls through to the COMP branch. There is no third layout,
                ' and an unknown name raises no error.
                Try
                    ' This branch writes only to sQDBIInt, and the other branch writes only to
                    ' sHPInt. A QDBI call therefore leaves sHPInt holding whatever the last COMP
                    ' call put there, and a COMP call does the same to sQDBIInt.
                    With sQDBIInt
                        ' Both dates in this branch go through VBDateToHPUnsignedNum, so the
                        ' effective date and the audit date are stored in one form within the QDBI
                        ' layout. The COMP branch swaps in VBDateToCOMP for both dates together.
                        .Txcit36EffDate = VBDateToHPUnsignedNum(Me.Txcit36EffDate)
                        .Txcit36AuditDate = VBDateToHPUnsignedNum(Me.Txcit36AuditDate)
                        ' The audit id is 8 wide in this layout and 4 wide in COMP. An id "PAY1"
                        ' becomes "PAY1" plus four spaces here, but exactly "PAY1" in COMP.
                        ' PadRight only lengthens a string, so an id longer than 8 reaches
                        ' VBStrToHPStr at its full length with 8 as the width argument.
                        If Not (Me.Txcit36AuditId Is Nothing) Then
                            .Txcit36AuditId = VBStrToHPStr(Me.Txcit36AuditId.PadRight(8), 8)
                        Else
                            ' A Nothing id is written as spaces of the full width, so a missing
                            ' value gives a blank field, not an error. Every string field below
                            ' follows the same pattern, with its own width.
                            .Txcit36AuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        ' A comment "Rate update" has 11 characters and gets 19 trailing spaces to
                        ' reach 30. An empty string is not Nothing, so it takes this path, yet
                        ' PadRight(30) turns it into the same 30 spaces that the Else path writes.
                        If Not (Me.Txcit36Comment Is Nothing) Then
                            ' The comment is 30 characters wide in both layouts, and a Nothing
                            ' comment becomes 30 spaces.
                            .Txcit36Comment = VBStrToHPStr(Me.Txcit36Comment.PadRight(30), 30)
                        Else
                            .Txcit36Comment = VBStrToHPStr(Space(30), 30)
                        End If
                        ' Txcit36SupRate and the ten percentages go through the unsigned routine.
                        ' The COMP branch passes the same argument pairs to its own converters (0,
                        ' 4 here and 0, 6 for the percentages), so each numeric field gets the
                        ' same pair in both layouts.
                        .Txcit36SupRate = VarToHPUnsignedNum(Me.Txcit36SupRate, 0, 4)
                        ' Txcit36Whallow is the only field in this branch converted with
                        ' VarToQDBISignedNum, and the only one given the pair 5, 2. Its
                        ' counterpart in the COMP branch is VarToCOMP3 rather than VarToCOMP.
                        .Txcit36Whallow = VarToQDBISignedNum(Me.Txcit36Whallow, 5, 2)
                        'withholding exemptions for 5 tables - single then married
                        If Not (Me.Txcit36W4Cc(0) Is Nothing) Then
                            ' The arrays Txcit36W4Cc, Txcit36W4Name, Txcit36TaxPct and
                            ' Txcit36TaxRule must each hold at least ten elements, and index k
                            ' fills slot k+1. A shorter array or a Nothing array throws inside the
                            ' Try and ends in the ApplicationException below. The same rule
                            ' applies to the COMP branch.
                            .Txcit36W4Cc_1 = VBStrToHPStr(Me.Txcit36W4Cc(0).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_1 = VBStrToHPStr(Space(2), 2)
                        End If
                        ' Each element is tested on its own. A Nothing at index 1 blanks only slot
                        ' 2, while indexes 0 and 2 keep their values. An empty string is not
                        ' Nothing, but PadRight(2) makes it the same two spaces the Else path
                        ' writes.
                        If Not (Me.Txcit36W4Cc(1) Is Nothing) Then
                            .Txcit36W4Cc_2 = VBStrToHPStr(Me.Txcit36W4Cc(1).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_2 = VBStrToHPStr(Space(2), 2)
                        End If
                        ' Element k always goes to the field with suffix k+1, so index 2 goes to
                        ' Txcit36W4Cc_3. Txcit36W4Name, Txcit36TaxPct and Txcit36TaxRule are
                        ' unrolled the same way, so element k of each array also lands in its own
                        ' slot k+1.
                        If Not (Me.Txcit36W4Cc(2) Is Nothing) Then
                            .Txcit36W4Cc_3 = VBStrToHPStr(Me.Txcit36W4Cc(2).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_3 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Cc(3) Is Nothing) Then
                            .Txcit36W4Cc_4 = VBStrToHPStr(Me.Txcit36W4Cc(3).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_4 = VBStrToHPStr(Space(2), 2)
                        End If
                        ' PadRight only adds spaces. A code "A" becomes "A ", but a code "ABC"
                        ' stays three characters and reaches VBStrToHPStr with width 2, which
                        ' leaves any cutting to that routine.
                        If Not (Me.Txcit36W4Cc(4) Is Nothing) Then
                            .Txcit36W4Cc_5 = VBStrToHPStr(Me.Txcit36W4Cc(4).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_5 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Cc(5) Is Nothing) Then
                            .Txcit36W4Cc_6 = VBStrToHPStr(Me.Txcit36W4Cc(5).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_6 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Cc(6) Is Nothing) Then
                            .Txcit36W4Cc_7 = VBStrToHPStr(Me.Txcit36W4Cc(6).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_7 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Cc(7) Is Nothing) Then
                            .Txcit36W4Cc_8 = VBStrToHPStr(Me.Txcit36W4Cc(7).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_8 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Cc(8) Is Nothing) Then
                            .Txcit36W4Cc_9 = VBStrToHPStr(Me.Txcit36W4Cc(8).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_9 = VBStrToHPStr(Space(2), 2)
                        End If
                        ' Index 9 is the last code read. Any elements after the tenth are never
                        ' touched here, so they cause no error and never reach the record.
                        If Not (Me.Txcit36W4Cc(9) Is Nothing) Then
                            .Txcit36W4Cc_10 = VBStrToHPStr(Me.Txcit36W4Cc(9).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_10 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Name(0) Is Nothing) Then
                            ' Each name is 20 characters wide in both layouts, and a Nothing name
                            ' becomes 20 spaces.
                            .Txcit36W4Name_1 = VBStrToHPStr(Me.Txcit36W4Name(0).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_1 = VBStrToHPStr(Space(20), 20)
                        End If
                        ' A name "SINGLE" has 6 characters and gets 14 trailing spaces to make 20.
                        ' A name longer than 20 passes PadRight unchanged and arrives with width
                        ' 20.
                        If Not (Me.Txcit36W4Name(1) Is Nothing) Then
                            .Txcit36W4Name_2 = VBStrToHPStr(Me.Txcit36W4Name(1).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_2 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(2) Is Nothing) Then
                            .Txcit36W4Name_3 = VBStrToHPStr(Me.Txcit36W4Name(2).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_3 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(3) Is Nothing) Then
                            .Txcit36W4Name_4 = VBStrToHPStr(Me.Txcit36W4Name(3).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_4 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(4) Is Nothing) Then
                            .Txcit36W4Name_5 = VBStrToHPStr(Me.Txcit36W4Name(4).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_5 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(5) Is Nothing) Then
                            .Txcit36W4Name_6 = VBStrToHPStr(Me.Txcit36W4Name(5).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_6 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(6) Is Nothing) Then
                            .Txcit36W4Name_7 = VBStrToHPStr(Me.Txcit36W4Name(6).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_7 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(7) Is Nothing) Then
                            .Txcit36W4Name_8 = VBStrToHPStr(Me.Txcit36W4Name(7).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_8 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(8) Is Nothing) Then
                            .Txcit36W4Name_9 = VBStrToHPStr(Me.Txcit36W4Name(8).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_9 = VBStrToHPStr(Space(20), 20)
                        End If
                        ' Txcit36W4Name(9) is the last name read. An eleventh name in the array is
                        ' ignored in the same way as extra codes.
                        If Not (Me.Txcit36W4Name(9) Is Nothing) Then
                            .Txcit36W4Name_10 = VBStrToHPStr(Me.Txcit36W4Name(9).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_10 = VBStrToHPStr(Space(20), 20)
                        End If

                        'Tax percentages for federal and state taxes for withholding
                        .Txcit36TaxPct_1 = VarToHPUnsignedNum(Me.Txcit36TaxPct(0), 0, 6)
                        ' Unlike the string fields, the percentages are passed without a Nothing
                        ' check, so an empty element is left to VarToHPUnsignedNum. All ten use
                        ' the argument pair 0, 6, as the COMP branch does.
                        .Txcit36TaxPct_2 = VarToHPUnsignedNum(Me.Txcit36TaxPct(1), 0, 6)
                        ' Each percentage is passed straight from its array element, with no
                        ' padding or default. Whatever VarToHPUnsignedNum returns for that value
                        ' is stored as the field.
                        .Txcit36TaxPct_3 = VarToHPUnsignedNum(Me.Txcit36TaxPct(2), 0, 6)
                        .Txcit36TaxPct_4 = VarToHPUnsignedNum(Me.Txcit36TaxPct(3), 0, 6)
                        .Txcit36TaxPct_5 = VarToHPUnsignedNum(Me.Txcit36TaxPct(4), 0, 6)
                        .Txcit36TaxPct_6 = VarToHPUnsignedNum(Me.Txcit36TaxPct(5), 0, 6)
                        .Txcit36TaxPct_7 = VarToHPUnsignedNum(Me.Txcit36TaxPct(6), 0, 6)
                        .Txcit36TaxPct_8 = VarToHPUnsignedNum(Me.Txcit36TaxPct(7), 0, 6)
                        .Txcit36TaxPct_9 = VarToHPUnsignedNum(Me.Txcit36TaxPct(8), 0, 6)
                        ' Txcit36TaxPct has no Nothing test. A Nothing array therefore throws at
                        ' index 0, after the dates, audit id, comment, rates, codes and names of
                        ' this call are already written into sQDBIInt.
                        .Txcit36TaxPct_10 = VarToHPUnsignedNum(Me.Txcit36TaxPct(9), 0, 6)


                        'Tax rule code
                        If Not (Me.Txcit36TaxRule(0) Is Nothing) Then
                            ' Rule codes are 2 characters wide in both layouts, and a Nothing code
                            ' becomes two spaces.
                            .Txcit36TaxRule_1 = VBStrToHPStr(Me.Txcit36TaxRule(0).PadRight(2), 2)
                        Else
                            ' A rule code "F" becomes "F " before conversion. Since Nothing and an
                            ' empty string both produce two spaces, the record cannot tell them
                            ' apart.
                            .Txcit36TaxRule_1 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(1) Is Nothing) Then
                            .Txcit36TaxRule_2 = VBStrToHPStr(Me.Txcit36TaxRule(1).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_2 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(2) Is Nothing) Then
                            .Txcit36TaxRule_3 = VBStrToHPStr(Me.Txcit36TaxRule(2).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_3 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(3) Is Nothing) Then
                            .Txcit36TaxRule_4 = VBStrToHPStr(Me.Txcit36TaxRule(3).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_4 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(4) Is Nothing) Then
                            .Txcit36TaxRule_5 = VBStrToHPStr(Me.Txcit36TaxRule(4).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_5 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(5) Is Nothing) Then
                            .Txcit36TaxRule_6 = VBStrToHPStr(Me.Txcit36TaxRule(5).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_6 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(6) Is Nothing) Then
                            .Txcit36TaxRule_7 = VBStrToHPStr(Me.Txcit36TaxRule(6).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_7 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(7) Is Nothing) Then
                            .Txcit36TaxRule_8 = VBStrToHPStr(Me.Txcit36TaxRule(7).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_8 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(8) Is Nothing) Then
                            .Txcit36TaxRule_9 = VBStrToHPStr(Me.Txcit36TaxRule(8).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_9 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(9) Is Nothing) Then
                            .Txcit36TaxRule_10 = VBStrToHPStr(Me.Txcit36TaxRule(9).PadRight(2), 2)
                        Else
                            ' This is the last field assigned in the branch, and the AsString read
                            ' follows it directly. A new field added to sQDBIInt needs its own
                            ' assignment placed before that read.
                            .Txcit36TaxRule_10 = VBStrToHPStr(Space(2), 2)
                        End If

                        ' The text comes from sQDBIInt.AsString, built from the fields just set,
                        ' so every field must be assigned before this line. sQDBIInt is not local
                        ' to this call, so a field left unassigned keeps whatever value it held
                        ' before.
                        AsString = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' When this Catch runs, the fields assigned before the failing line stay in
                    ' sQDBIInt, because nothing here resets the structure. A later successful call
                    ' overwrites them. The dialog text and the exception text are built from the
                    ' same pieces, so both show identical wording.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception carries only the text of the first one, not the exception
                    ' itself as InnerException, so callers cannot catch by the original type. The
                    ' message box must be dismissed before this line runs, so the throw waits on
                    ' the user.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                'Store in COMP format.
                Try
                    ' This branch builds the same fields in the same order as the QDBI branch. It
                    ' differs only in the date and number conversions and in the audit id width.
                    With sHPInt
                        ' VBDateToCOMP replaces VBDateToHPUnsignedNum for both dates in this
                        ' layout.
                        .Txcit36EffDate = VBDateToCOMP(Me.Txcit36EffDate)
                        ' The audit date also goes through VBDateToCOMP, so both dates take one
                        ' form within the COMP layout, as they do in QDBI.
                        .Txcit36AuditDate = VBDateToCOMP(Me.Txcit36AuditDate)
                        ' The audit id width, 4 here against 8 in QDBI, is the only string width
                        ' that differs between the branches. "PAY1" fits exactly. "PAYROLL1" has 8
                        ' characters, passes PadRight(4) unchanged, and reaches VBStrToHPStr with
                        ' width 4.
                        If Not (Me.Txcit36AuditId Is Nothing) Then
                            .Txcit36AuditId = VBStrToHPStr(Me.Txcit36AuditId.PadRight(4), 4)
                        Else
                            .Txcit36AuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        ' The comment is padded to 30 here, as in QDBI. The same input yields the
                        ' same padded text in both layouts before VBStrToHPStr runs.
                        If Not (Me.Txcit36Comment Is Nothing) Then
                            .Txcit36Comment = VBStrToHPStr(Me.Txcit36Comment.PadRight(30), 30)
                        Else
                            .Txcit36Comment = VBStrToHPStr(Space(30), 30)
                        End If
                        ' VarToCOMP gets the pair 0, 4 that VarToHPUnsignedNum gets for the same
                        ' rate in the QDBI branch.
                        .Txcit36SupRate = VarToCOMP(Me.Txcit36SupRate, 0, 4)
                        ' This is the only VarToCOMP3 call in the function. Every other numeric
                        ' field in this branch goes through VarToCOMP.
                        .Txcit36Whallow = VarToCOMP3(Me.Txcit36Whallow, 5, 2)
                        'withholding exemptions for 5 tables - single then married
                        If Not (Me.Txcit36W4Cc(0) Is Nothing) Then
                            ' The code, name and rule blocks below repeat the QDBI branch line for
                            ' line, with widths 2, 20 and 2. Both layouts use VBStrToHPStr for
                            ' their strings, so only the target structure changes.
                            .Txcit36W4Cc_1 = VBStrToHPStr(Me.Txcit36W4Cc(0).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_1 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Cc(1) Is Nothing) Then
                            .Txcit36W4Cc_2 = VBStrToHPStr(Me.Txcit36W4Cc(1).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_2 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Cc(2) Is Nothing) Then
                            .Txcit36W4Cc_3 = VBStrToHPStr(Me.Txcit36W4Cc(2).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_3 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Cc(3) Is Nothing) Then
                            .Txcit36W4Cc_4 = VBStrToHPStr(Me.Txcit36W4Cc(3).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_4 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Cc(4) Is Nothing) Then
                            .Txcit36W4Cc_5 = VBStrToHPStr(Me.Txcit36W4Cc(4).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_5 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Cc(5) Is Nothing) Then
                            .Txcit36W4Cc_6 = VBStrToHPStr(Me.Txcit36W4Cc(5).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_6 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Cc(6) Is Nothing) Then
                            .Txcit36W4Cc_7 = VBStrToHPStr(Me.Txcit36W4Cc(6).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_7 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Cc(7) Is Nothing) Then
                            .Txcit36W4Cc_8 = VBStrToHPStr(Me.Txcit36W4Cc(7).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_8 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Cc(8) Is Nothing) Then
                            .Txcit36W4Cc_9 = VBStrToHPStr(Me.Txcit36W4Cc(8).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_9 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36W4Cc(9) Is Nothing) Then
                            .Txcit36W4Cc_10 = VBStrToHPStr(Me.Txcit36W4Cc(9).PadRight(2), 2)
                        Else
                            .Txcit36W4Cc_10 = VBStrToHPStr(Space(2), 2)
                        End If
                        ' As in QDBI, a Nothing name and an empty name both become 20 spaces, and
                        ' element 0 fills Txcit36W4Name_1.
                        If Not (Me.Txcit36W4Name(0) Is Nothing) Then
                            .Txcit36W4Name_1 = VBStrToHPStr(Me.Txcit36W4Name(0).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_1 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(1) Is Nothing) Then
                            .Txcit36W4Name_2 = VBStrToHPStr(Me.Txcit36W4Name(1).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_2 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(2) Is Nothing) Then
                            .Txcit36W4Name_3 = VBStrToHPStr(Me.Txcit36W4Name(2).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_3 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(3) Is Nothing) Then
                            .Txcit36W4Name_4 = VBStrToHPStr(Me.Txcit36W4Name(3).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_4 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(4) Is Nothing) Then
                            .Txcit36W4Name_5 = VBStrToHPStr(Me.Txcit36W4Name(4).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_5 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(5) Is Nothing) Then
                            .Txcit36W4Name_6 = VBStrToHPStr(Me.Txcit36W4Name(5).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_6 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(6) Is Nothing) Then
                            .Txcit36W4Name_7 = VBStrToHPStr(Me.Txcit36W4Name(6).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_7 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(7) Is Nothing) Then
                            .Txcit36W4Name_8 = VBStrToHPStr(Me.Txcit36W4Name(7).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_8 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(8) Is Nothing) Then
                            .Txcit36W4Name_9 = VBStrToHPStr(Me.Txcit36W4Name(8).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_9 = VBStrToHPStr(Space(20), 20)
                        End If
                        If Not (Me.Txcit36W4Name(9) Is Nothing) Then
                            .Txcit36W4Name_10 = VBStrToHPStr(Me.Txcit36W4Name(9).PadRight(20), 20)
                        Else
                            .Txcit36W4Name_10 = VBStrToHPStr(Space(20), 20)
                        End If
                        'Tax percentages for federal and state taxes for withholding
                        .Txcit36TaxPct_1 = VarToCOMP(Me.Txcit36TaxPct(0), 0, 6)
                        ' As in QDBI, the percentage elements reach VarToCOMP with no Nothing
                        ' test, and each uses the pair 0, 6.
                        .Txcit36TaxPct_2 = VarToCOMP(Me.Txcit36TaxPct(1), 0, 6)
                        .Txcit36TaxPct_3 = VarToCOMP(Me.Txcit36TaxPct(2), 0, 6)
                        .Txcit36TaxPct_4 = VarToCOMP(Me.Txcit36TaxPct(3), 0, 6)
                        .Txcit36TaxPct_5 = VarToCOMP(Me.Txcit36TaxPct(4), 0, 6)
                        .Txcit36TaxPct_6 = VarToCOMP(Me.Txcit36TaxPct(5), 0, 6)
                        .Txcit36TaxPct_7 = VarToCOMP(Me.Txcit36TaxPct(6), 0, 6)
                        .Txcit36TaxPct_8 = VarToCOMP(Me.Txcit36TaxPct(7), 0, 6)
                        .Txcit36TaxPct_9 = VarToCOMP(Me.Txcit36TaxPct(8), 0, 6)
                        ' The tenth percentage is the last numeric field set in this branch. The
                        ' remaining assignments are all two-character rule codes.
                        .Txcit36TaxPct_10 = VarToCOMP(Me.Txcit36TaxPct(9), 0, 6)


                        'Tax rule code
                        If Not (Me.Txcit36TaxRule(0) Is Nothing) Then
                            ' Rule code element 0 fills Txcit36TaxRule_1. A Nothing element writes
                            ' two spaces in place of the code, as in QDBI.
                            .Txcit36TaxRule_1 = VBStrToHPStr(Me.Txcit36TaxRule(0).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_1 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(1) Is Nothing) Then
                            .Txcit36TaxRule_2 = VBStrToHPStr(Me.Txcit36TaxRule(1).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_2 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(2) Is Nothing) Then
                            .Txcit36TaxRule_3 = VBStrToHPStr(Me.Txcit36TaxRule(2).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_3 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(3) Is Nothing) Then
                            .Txcit36TaxRule_4 = VBStrToHPStr(Me.Txcit36TaxRule(3).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_4 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(4) Is Nothing) Then
                            .Txcit36TaxRule_5 = VBStrToHPStr(Me.Txcit36TaxRule(4).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_5 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(5) Is Nothing) Then
                            .Txcit36TaxRule_6 = VBStrToHPStr(Me.Txcit36TaxRule(5).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_6 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(6) Is Nothing) Then
                            .Txcit36TaxRule_7 = VBStrToHPStr(Me.Txcit36TaxRule(6).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_7 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(7) Is Nothing) Then
                            .Txcit36TaxRule_8 = VBStrToHPStr(Me.Txcit36TaxRule(7).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_8 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(8) Is Nothing) Then
                            .Txcit36TaxRule_9 = VBStrToHPStr(Me.Txcit36TaxRule(8).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_9 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not (Me.Txcit36TaxRule(9) Is Nothing) Then
                            .Txcit36TaxRule_10 = VBStrToHPStr(Me.Txcit36TaxRule(9).PadRight(2), 2)
                        Else
                            .Txcit36TaxRule_10 = VBStrToHPStr(Space(2), 2)
                        End If
                        ' As in the QDBI branch, every field of sHPInt must be assigned before
                        ' this line, or its earlier value goes into the record.
                        AsString = sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' Same handling as the QDBI branch: the message box waits for the user, and
                    ' only the message and stack trace text travel on in the new exception.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Each branch can leave normally only after it sets AsString from its
                    ' structure, and each failure leaves through this throw or the QDBI one. A
                    ' caller therefore never receives an unset result without an
                    ' ApplicationException.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

    End Structure

End Class
