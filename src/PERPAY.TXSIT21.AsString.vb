' Turns the in-memory TXSIT21 record into a fixed-layout text record, picking one of two layouts
' from a format code. The code "QDBI" fills the sQDBIInt buffer, and any other code fills sHPInt.
' Each branch copies the two dates, the two padded text fields, five single numbers and four
' ten-element arrays into the buffer's fields through QSSHPNET conversion helpers. It then returns
' the text the buffer's own AsString builds. Both buffers are members of the structure, so each
' call overwrites the fields it sets and leaves any other buffer contents as they were.
Option Strict Off
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Partial Public Class PERPAY

    Partial Public Structure TXSIT21 'CROSS YEAR STATE INCOME TAX TABLES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Txsit21Over, Txsit21NotOver, Txsit21TaxBase and Txsit21TaxPct must each have at least
        ''' ten elements, indexes 0 to 9. A shorter or Nothing array raises an exception inside the
        ''' Try, which is then reported and rethrown as an ApplicationException.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim Result As String
            Dim Format As String
            ' The code is matched after upper-casing and trimming, so " qdbi " becomes "QDBI" and
            ' selects the first branch. A code such as "QDB" or "QDBIX" falls through to the Else
            ' branch.
            Format = Trim(UCase(DataFormatString))
            If Format = "QDBI" Then
                Try
                    ' The fields are written into the shared sQDBIInt member, not into a local
                    ' copy. The text returned below therefore reflects exactly what this block has
                    ' just assigned.
                    With sQDBIInt
                        ' In this layout both dates go through VBDateToHPUnsignedNum. The Else
                        ' branch uses VBDateToCOMP instead, so the two layouts store dates
                        ' differently.
                        .Txsit21EffDate = QSSHPNET.VBDateToHPUnsignedNum(Txsit21EffDate)
                        .Txsit21AuditDate = QSSHPNET.VBDateToHPUnsignedNum(Txsit21AuditDate)
                        ' The Nothing check comes first because calling PadRight on Nothing would
                        ' throw. PadRight(8) only lengthens a string, so "AB" becomes "AB" plus
                        ' six spaces, while a value longer than eight characters reaches
                        ' VBStrToHPStr at its full length.
                        If Not Txsit21AuditId Is Nothing Then
                            .Txsit21AuditId = QSSHPNET.VBStrToHPStr(Txsit21AuditId.PadRight(8), 8)
                        Else
                            ' A missing audit id becomes eight spaces, so the field is written
                            ' blank instead of failing.
                            .Txsit21AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Txsit21Comment Is Nothing Then
                            ' The comment field has a width of 30 in both layouts. Only the audit
                            ' id width differs: 8 here and 4 in the Else branch.
                            .Txsit21Comment = QSSHPNET.VBStrToHPStr(Txsit21Comment.PadRight(30), 30)
                        Else
                            .Txsit21Comment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' The rates use the unsigned helper with the pair (0, 4). Exemption and
                        ' the deduction limits use the signed helper with (5, 2). Each field gets
                        ' the same argument pair in both branches, so a width change must be made
                        ' in both places.
                        .Txsit21SupRate = QSSHPNET.VarToHPUnsignedNum(Txsit21SupRate, 0, 4)
                        .Txsit21Exemption = QSSHPNET.VarToQDBISignedNum(Txsit21Exemption, 5, 2)
                        .Txsit21DeductRate = QSSHPNET.VarToHPUnsignedNum(Txsit21DeductRate, 0, 4)
                        .Txsit21DeductMin = QSSHPNET.VarToQDBISignedNum(Txsit21DeductMin, 5, 2)
                        .Txsit21DeductMax = QSSHPNET.VarToQDBISignedNum(Txsit21DeductMax, 5, 2)
                        ' The zero-based array index maps to a one-based field suffix, index i
                        ' going to suffix i + 1. For example, Txsit21Over(0) fills Txsit21Over_1
                        ' and Txsit21Over(9) fills Txsit21Over_10. All ten elements of Over and
                        ' NotOver use the signed helper with (6, 2).
                        .Txsit21Over_1 = QSSHPNET.VarToQDBISignedNum(Txsit21Over(0), 6, 2)
                        .Txsit21Over_2 = QSSHPNET.VarToQDBISignedNum(Txsit21Over(1), 6, 2)
                        .Txsit21Over_3 = QSSHPNET.VarToQDBISignedNum(Txsit21Over(2), 6, 2)
                        .Txsit21Over_4 = QSSHPNET.VarToQDBISignedNum(Txsit21Over(3), 6, 2)
                        .Txsit21Over_5 = QSSHPNET.VarToQDBISignedNum(Txsit21Over(4), 6, 2)
                        .Txsit21Over_6 = QSSHPNET.VarToQDBISignedNum(Txsit21Over(5), 6, 2)
                        .Txsit21Over_7 = QSSHPNET.VarToQDBISignedNum(Txsit21Over(6), 6, 2)
                        .Txsit21Over_8 = QSSHPNET.VarToQDBISignedNum(Txsit21Over(7), 6, 2)
                        .Txsit21Over_9 = QSSHPNET.VarToQDBISignedNum(Txsit21Over(8), 6, 2)
                        .Txsit21Over_10 = QSSHPNET.VarToQDBISignedNum(Txsit21Over(9), 6, 2)
                        .Txsit21NotOver_1 = QSSHPNET.VarToQDBISignedNum(Txsit21NotOver(0), 6, 2)
                        .Txsit21NotOver_2 = QSSHPNET.VarToQDBISignedNum(Txsit21NotOver(1), 6, 2)
                        .Txsit21NotOver_3 = QSSHPNET.VarToQDBISignedNum(Txsit21NotOver(2), 6, 2)
                        .Txsit21NotOver_4 = QSSHPNET.VarToQDBISignedNum(Txsit21NotOver(3), 6, 2)
                        .Txsit21NotOver_5 = QSSHPNET.VarToQDBISignedNum(Txsit21NotOver(4), 6, 2)
                        .Txsit21NotOver_6 = QSSHPNET.VarToQDBISignedNum(Txsit21NotOver(5), 6, 2)
                        .Txsit21NotOver_7 = QSSHPNET.VarToQDBISignedNum(Txsit21NotOver(6), 6, 2)
                        .Txsit21NotOver_8 = QSSHPNET.VarToQDBISignedNum(Txsit21NotOver(7), 6, 2)
                        .Txsit21NotOver_9 = QSSHPNET.VarToQDBISignedNum(Txsit21NotOver(8), 6, 2)
                        .Txsit21NotOver_10 = QSSHPNET.VarToQDBISignedNum(Txsit21NotOver(9), 6, 2)
                        ' TaxBase entries use (5, 2), one less than the (6, 2) given to Over and
                        ' NotOver.
                        .Txsit21TaxBase_1 = QSSHPNET.VarToQDBISignedNum(Txsit21TaxBase(0), 5, 2)
                        .Txsit21TaxBase_2 = QSSHPNET.VarToQDBISignedNum(Txsit21TaxBase(1), 5, 2)
                        .Txsit21TaxBase_3 = QSSHPNET.VarToQDBISignedNum(Txsit21TaxBase(2), 5, 2)
                        .Txsit21TaxBase_4 = QSSHPNET.VarToQDBISignedNum(Txsit21TaxBase(3), 5, 2)
                        .Txsit21TaxBase_5 = QSSHPNET.VarToQDBISignedNum(Txsit21TaxBase(4), 5, 2)
                        .Txsit21TaxBase_6 = QSSHPNET.VarToQDBISignedNum(Txsit21TaxBase(5), 5, 2)
                        .Txsit21TaxBase_7 = QSSHPNET.VarToQDBISignedNum(Txsit21TaxBase(6), 5, 2)
                        .Txsit21TaxBase_8 = QSSHPNET.VarToQDBISignedNum(Txsit21TaxBase(7), 5, 2)
                        .Txsit21TaxBase_9 = QSSHPNET.VarToQDBISignedNum(Txsit21TaxBase(8), 5, 2)
                        .Txsit21TaxBase_10 = QSSHPNET.VarToQDBISignedNum(Txsit21TaxBase(9), 5, 2)
                        ' The percentage entries are the only array written with the unsigned
                        ' helper, using (0, 6).
                        .Txsit21TaxPct_1 = QSSHPNET.VarToHPUnsignedNum(Txsit21TaxPct(0), 0, 6)
                        .Txsit21TaxPct_2 = QSSHPNET.VarToHPUnsignedNum(Txsit21TaxPct(1), 0, 6)
                        .Txsit21TaxPct_3 = QSSHPNET.VarToHPUnsignedNum(Txsit21TaxPct(2), 0, 6)
                        .Txsit21TaxPct_4 = QSSHPNET.VarToHPUnsignedNum(Txsit21TaxPct(3), 0, 6)
                        .Txsit21TaxPct_5 = QSSHPNET.VarToHPUnsignedNum(Txsit21TaxPct(4), 0, 6)
                        .Txsit21TaxPct_6 = QSSHPNET.VarToHPUnsignedNum(Txsit21TaxPct(5), 0, 6)
                        .Txsit21TaxPct_7 = QSSHPNET.VarToHPUnsignedNum(Txsit21TaxPct(6), 0, 6)
                        .Txsit21TaxPct_8 = QSSHPNET.VarToHPUnsignedNum(Txsit21TaxPct(7), 0, 6)
                        .Txsit21TaxPct_9 = QSSHPNET.VarToHPUnsignedNum(Txsit21TaxPct(8), 0, 6)
                        .Txsit21TaxPct_10 = QSSHPNET.VarToHPUnsignedNum(Txsit21TaxPct(9), 0, 6)
                        ' The result is read only after every field above has been assigned. If
                        ' any conversion throws, no partial text is returned.
                        Result = sQDBIInt.AsString()
                    End With
                Catch ex As Exception
                    ' MsgBox shows a modal dialog and waits for it to be closed before the rethrow
                    ' happens. The new ApplicationException carries the original message and stack
                    ' trace only as text, not as an InnerException.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' This branch handles every code except "QDBI", including an empty string.
                Try
                    With sHPInt
                        ' Here the dates are converted with VBDateToCOMP rather than the
                        ' unsigned-number form used for QDBI.
                        .Txsit21EffDate = QSSHPNET.VBDateToCOMP(Txsit21EffDate)
                        .Txsit21AuditDate = QSSHPNET.VBDateToCOMP(Txsit21AuditDate)
                        If Not Txsit21AuditId Is Nothing Then
                            ' The audit id is padded to 4 characters here, against 8 in the QDBI
                            ' layout.
                            .Txsit21AuditId = QSSHPNET.VBStrToHPStr(Txsit21AuditId.PadRight(4), 4)
                        Else
                            .Txsit21AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Txsit21Comment Is Nothing Then
                            .Txsit21Comment = QSSHPNET.VBStrToHPStr(Txsit21Comment.PadRight(30), 30)
                        Else
                            .Txsit21Comment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' Unsigned fields go through VarToCOMP and signed fields through
                        ' VarToCOMP3, following the same split as the Unsigned and Signed helpers
                        ' in the QDBI branch, with identical argument pairs.
                        .Txsit21SupRate = QSSHPNET.VarToCOMP(Txsit21SupRate, 0, 4)
                        .Txsit21Exemption = QSSHPNET.VarToCOMP3(Txsit21Exemption, 5, 2)
                        .Txsit21DeductRate = QSSHPNET.VarToCOMP(Txsit21DeductRate, 0, 4)
                        .Txsit21DeductMin = QSSHPNET.VarToCOMP3(Txsit21DeductMin, 5, 2)
                        .Txsit21DeductMax = QSSHPNET.VarToCOMP3(Txsit21DeductMax, 5, 2)
                        ' The index-to-suffix mapping is the same as above: element i fills the
                        ' field ending in i + 1.
                        .Txsit21Over_1 = QSSHPNET.VarToCOMP3(Txsit21Over(0), 6, 2)
                        .Txsit21Over_2 = QSSHPNET.VarToCOMP3(Txsit21Over(1), 6, 2)
                        .Txsit21Over_3 = QSSHPNET.VarToCOMP3(Txsit21Over(2), 6, 2)
                        .Txsit21Over_4 = QSSHPNET.VarToCOMP3(Txsit21Over(3), 6, 2)
                        .Txsit21Over_5 = QSSHPNET.VarToCOMP3(Txsit21Over(4), 6, 2)
                        .Txsit21Over_6 = QSSHPNET.VarToCOMP3(Txsit21Over(5), 6, 2)
                        .Txsit21Over_7 = QSSHPNET.VarToCOMP3(Txsit21Over(6), 6, 2)
                        .Txsit21Over_8 = QSSHPNET.VarToCOMP3(Txsit21Over(7), 6, 2)
                        .Txsit21Over_9 = QSSHPNET.VarToCOMP3(Txsit21Over(8), 6, 2)
                        .Txsit21Over_10 = QSSHPNET.VarToCOMP3(Txsit21Over(9), 6, 2)
                        .Txsit21NotOver_1 = QSSHPNET.VarToCOMP3(Txsit21NotOver(0), 6, 2)
                        .Txsit21NotOver_2 = QSSHPNET.VarToCOMP3(Txsit21NotOver(1), 6, 2)
                        .Txsit21NotOver_3 = QSSHPNET.VarToCOMP3(Txsit21NotOver(2), 6, 2)
                        .Txsit21NotOver_4 = QSSHPNET.VarToCOMP3(Txsit21NotOver(3), 6, 2)
                        .Txsit21NotOver_5 = QSSHPNET.VarToCOMP3(Txsit21NotOver(4), 6, 2)
                        .Txsit21NotOver_6 = QSSHPNET.VarToCOMP3(Txsit21NotOver(5), 6, 2)
                        .Txsit21NotOver_7 = QSSHPNET.VarToCOMP3(Txsit21NotOver(6), 6, 2)
                        .Txsit21NotOver_8 = QSSHPNET.VarToCOMP3(Txsit21NotOver(7), 6, 2)
                        .Txsit21NotOver_9 = QSSHPNET.VarToCOMP3(Txsit21NotOver(8), 6, 2)
                        .Txsit21NotOver_10 = QSSHPNET.VarToCOMP3(Txsit21NotOver(9), 6, 2)
                        .Txsit21TaxBase_1 = QSSHPNET.VarToCOMP3(Txsit21TaxBase(0), 5, 2)
                        .Txsit21TaxBase_2 = QSSHPNET.VarToCOMP3(Txsit21TaxBase(1), 5, 2)
                        .Txsit21TaxBase_3 = QSSHPNET.VarToCOMP3(Txsit21TaxBase(2), 5, 2)
                        .Txsit21TaxBase_4 = QSSHPNET.VarToCOMP3(Txsit21TaxBase(3), 5, 2)
                        .Txsit21TaxBase_5 = QSSHPNET.VarToCOMP3(Txsit21TaxBase(4), 5, 2)
                        .Txsit21TaxBase_6 = QSSHPNET.VarToCOMP3(Txsit21TaxBase(5), 5, 2)
                        .Txsit21TaxBase_7 = QSSHPNET.VarToCOMP3(Txsit21TaxBase(6), 5, 2)
                        .Txsit21TaxBase_8 = QSSHPNET.VarToCOMP3(Txsit21TaxBase(7), 5, 2)
                        .Txsit21TaxBase_9 = QSSHPNET.VarToCOMP3(Txsit21TaxBase(8), 5, 2)
                        .Txsit21TaxBase_10 = QSSHPNET.VarToCOMP3(Txsit21TaxBase(9), 5, 2)
                        .Txsit21TaxPct_1 = QSSHPNET.VarToCOMP(Txsit21TaxPct(0), 0, 6)
                        .Txsit21TaxPct_2 = QSSHPNET.VarToCOMP(Txsit21TaxPct(1), 0, 6)
                        .Txsit21TaxPct_3 = QSSHPNET.VarToCOMP(Txsit21TaxPct(2), 0, 6)
                        .Txsit21TaxPct_4 = QSSHPNET.VarToCOMP(Txsit21TaxPct(3), 0, 6)
                        .Txsit21TaxPct_5 = QSSHPNET.VarToCOMP(Txsit21TaxPct(4), 0, 6)
                        .Txsit21TaxPct_6 = QSSHPNET.VarToCOMP(Txsit21TaxPct(5), 0, 6)
                        .Txsit21TaxPct_7 = QSSHPNET.VarToCOMP(Txsit21TaxPct(6), 0, 6)
                        .Txsit21TaxPct_8 = QSSHPNET.VarToCOMP(Txsit21TaxPct(7), 0, 6)
                        .Txsit21TaxPct_9 = QSSHPNET.VarToCOMP(Txsit21TaxPct(8), 0, 6)
                        .Txsit21TaxPct_10 = QSSHPNET.VarToCOMP(Txsit21TaxPct(9), 0, 6)
                        ' The text comes from sHPInt, so what is returned depends only on the
                        ' fields set in this block and on anything already left in that buffer.
                        Result = sHPInt.AsString()
                    End With
                Catch ex As Exception
                    ' Failures are reported the same way as in the QDBI branch. The message does
                    ' not say which layout was being built.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' Each failure path throws, so this line is reached only after one branch has assigned
            ' Result.
            Return Result
        End Function
    End Structure

End Class
