' Builds an M_FTE_TABLE value from a raw record image string, and makes that conversion and its
' reverse available through IMasterfileRetriever. The format string chooses one of two record
' layouts. For "QDBI" the string is parsed into the sQDBIInt member; any other value parses it
' into sHPInt. Each raw field is then converted with a QSSHPNET helper and copied into a new
' structure, which is returned. Both branches fill the same fields, so callers get the same shape
' for either layout, and StringToObject and ObjectToString only forward to FromString and
' AsString.
Imports LorroZo
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


    Partial Public Structure M_FTE_TABLE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Returns a new structure and does not fill Me. The parse member of the branch taken is
        ''' overwritten on every call. If any conversion fails, the error is shown in a message box
        ''' and rethrown as ApplicationException, so the caller never gets a partly filled value.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As M_FTE_TABLE
            'used by Retrieve functions to constitute structure from input record image string

            Dim vntRetVal As M_FTE_TABLE

            ' The Try covers the parse and every field conversion, so a malformed record, an
            ' unconvertible number or an undersized array all end in the same Catch.
            Try
                ' The new value gets the converted fields. The three arrays must have at least
                ' twenty elements after this constructor call, because indexes 0 to 19 are written
                ' below; otherwise the first array assignment throws into the Catch.
                Dim wc As New M_FTE_TABLE(Nothing)
                ' Trimming and upper-casing make the test ignore case and surrounding spaces, so "
                ' qdbi " selects the same branch as "QDBI".
                Dim sFmt As String = Trim(UCase(DataFormatString))
                ' Only an exact match after that step selects the QDBI layout. Every other value,
                ' including a misspelling, falls through to the HP layout without raising an error
                ' of its own.
                If sFmt = "QDBI" Then
                    ' The parsed record is stored before any field is read, and every read below
                    ' uses it, so this line must run first.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' In this layout the code field goes through DeflateString with the arguments
                    ' 2, "0" and True. The HP branch reads the same field with HPStrToVBStr only,
                    ' so the two layouts need not give identical text for the same stored value.
                    wc.FteDiNo = QSSHPNET.DeflateString(sQDBIInt.FteDiNo, 2, "0", True)
                    wc.FteCode = QSSHPNET.HPStrToVBStr(sQDBIInt.FteCode)
                    wc.FteFromPer(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_1, 4))
                    wc.FteFromPer(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_2, 4))
                    wc.FteFromPer(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_3, 4))
                    wc.FteFromPer(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_4, 4))
                    wc.FteFromPer(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_5, 4))
                    wc.FteFromPer(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_6, 4))
                    wc.FteFromPer(6) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_7, 4))
                    wc.FteFromPer(7) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_8, 4))
                    wc.FteFromPer(8) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_9, 4))
                    wc.FteFromPer(9) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_10, 4))
                    wc.FteFromPer(10) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_11, 4))
                    wc.FteFromPer(11) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_12, 4))
                    wc.FteFromPer(12) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_13, 4))
                    wc.FteFromPer(13) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_14, 4))
                    wc.FteFromPer(14) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_15, 4))
                    wc.FteFromPer(15) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_16, 4))
                    wc.FteFromPer(16) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_17, 4))
                    wc.FteFromPer(17) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_18, 4))
                    wc.FteFromPer(18) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_19, 4))
                    wc.FteFromPer(19) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteFromPer_20, 4))

                    ' The to-values use the same 1-to-0 shift and the same conversion: FteToPer_1
                    ' fills FteToPer(0), at the same indexes used for FteFromPer.
                    wc.FteToPer(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_1, 4))
                    wc.FteToPer(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_2, 4))
                    wc.FteToPer(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_3, 4))
                    wc.FteToPer(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_4, 4))
                    wc.FteToPer(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_5, 4))
                    wc.FteToPer(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_6, 4))
                    wc.FteToPer(6) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_7, 4))
                    wc.FteToPer(7) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_8, 4))
                    wc.FteToPer(8) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_9, 4))
                    wc.FteToPer(9) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_10, 4))
                    wc.FteToPer(10) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_11, 4))
                    wc.FteToPer(11) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_12, 4))
                    wc.FteToPer(12) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_13, 4))
                    wc.FteToPer(13) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_14, 4))
                    wc.FteToPer(14) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_15, 4))
                    wc.FteToPer(15) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_16, 4))
                    wc.FteToPer(16) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_17, 4))
                    wc.FteToPer(17) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_18, 4))
                    wc.FteToPer(18) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_19, 4))
                    wc.FteToPer(19) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteToPer_20, 4))

                    ' The third set of twenty follows the same pattern. Index i in all three
                    ' arrays comes from raw fields numbered i + 1; for instance index 4 comes from
                    ' FteFromPer_5, FteToPer_5 and FteAllowed_5.
                    wc.FteAllowed(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_1, 4))
                    wc.FteAllowed(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_2, 4))
                    wc.FteAllowed(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_3, 4))
                    wc.FteAllowed(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_4, 4))
                    wc.FteAllowed(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_5, 4))
                    wc.FteAllowed(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_6, 4))
                    wc.FteAllowed(6) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_7, 4))
                    wc.FteAllowed(7) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_8, 4))
                    wc.FteAllowed(8) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_9, 4))
                    wc.FteAllowed(9) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_10, 4))
                    wc.FteAllowed(10) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_11, 4))
                    wc.FteAllowed(11) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_12, 4))
                    wc.FteAllowed(12) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_13, 4))
                    wc.FteAllowed(13) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_14, 4))
                    wc.FteAllowed(14) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_15, 4))
                    wc.FteAllowed(15) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_16, 4))
                    wc.FteAllowed(16) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_17, 4))
                    wc.FteAllowed(17) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_18, 4))
                    wc.FteAllowed(18) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_19, 4))
                    wc.FteAllowed(19) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteAllowed_20, 4))

                    wc.FteAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.FteAuditId)
                    ' This layout reads the audit date and time with the HPUnsigned helpers. The
                    ' HP branch uses the COMP helpers for the same two fields, so a change to one
                    ' branch's audit handling does not carry over to the other.
                    wc.FteAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.FteAuditDate)
                    wc.FteAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.FteAuditTime, 0)
                Else
                    ' The HP layout parses into the separate sHPInt member and leaves sQDBIInt as
                    ' it was. After a call, only the member of the branch taken reflects the
                    ' latest input.
                    sHPInt = sHPInt.FromString(str)
                    ' Here the code field goes through HPStrToVBStr alone, with no DeflateString
                    ' step.
                    wc.FteDiNo = QSSHPNET.HPStrToVBStr(sHPInt.FteDiNo)
                    wc.FteCode = QSSHPNET.HPStrToVBStr(sHPInt.FteCode)
                    wc.FteFromPer(0) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_1, 3, 4)
                    wc.FteFromPer(1) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_2, 3, 4)
                    wc.FteFromPer(2) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_3, 3, 4)
                    wc.FteFromPer(3) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_4, 3, 4)
                    wc.FteFromPer(4) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_5, 3, 4)
                    wc.FteFromPer(5) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_6, 3, 4)
                    wc.FteFromPer(6) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_7, 3, 4)
                    wc.FteFromPer(7) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_8, 3, 4)
                    wc.FteFromPer(8) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_9, 3, 4)
                    wc.FteFromPer(9) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_10, 3, 4)
                    wc.FteFromPer(10) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_11, 3, 4)
                    wc.FteFromPer(11) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_12, 3, 4)
                    wc.FteFromPer(12) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_13, 3, 4)
                    wc.FteFromPer(13) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_14, 3, 4)
                    wc.FteFromPer(14) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_15, 3, 4)
                    wc.FteFromPer(15) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_16, 3, 4)
                    wc.FteFromPer(16) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_17, 3, 4)
                    wc.FteFromPer(17) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_18, 3, 4)
                    wc.FteFromPer(18) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_19, 3, 4)
                    wc.FteFromPer(19) = QSSHPNET.COMP3ToVar(sHPInt.FteFromPer_20, 3, 4)

                    ' As with the from-values, FteToPer_n lands at FteToPer(n - 1), the same
                    ' pairing as in the QDBI branch.
                    wc.FteToPer(0) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_1, 3, 4)
                    wc.FteToPer(1) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_2, 3, 4)
                    wc.FteToPer(2) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_3, 3, 4)
                    wc.FteToPer(3) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_4, 3, 4)
                    wc.FteToPer(4) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_5, 3, 4)
                    wc.FteToPer(5) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_6, 3, 4)
                    wc.FteToPer(6) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_7, 3, 4)
                    wc.FteToPer(7) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_8, 3, 4)
                    wc.FteToPer(8) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_9, 3, 4)
                    wc.FteToPer(9) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_10, 3, 4)
                    wc.FteToPer(10) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_11, 3, 4)
                    wc.FteToPer(11) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_12, 3, 4)
                    wc.FteToPer(12) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_13, 3, 4)
                    wc.FteToPer(13) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_14, 3, 4)
                    wc.FteToPer(14) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_15, 3, 4)
                    wc.FteToPer(15) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_16, 3, 4)
                    wc.FteToPer(16) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_17, 3, 4)
                    wc.FteToPer(17) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_18, 3, 4)
                    wc.FteToPer(18) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_19, 3, 4)
                    wc.FteToPer(19) = QSSHPNET.COMP3ToVar(sHPInt.FteToPer_20, 3, 4)

                    ' FteAllowed follows the same pattern, so both branches fill all sixty array
                    ' slots from index 0 to 19 from the twenty numbered raw fields of each kind.
                    wc.FteAllowed(0) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_1, 3, 4)
                    wc.FteAllowed(1) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_2, 3, 4)
                    wc.FteAllowed(2) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_3, 3, 4)
                    wc.FteAllowed(3) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_4, 3, 4)
                    wc.FteAllowed(4) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_5, 3, 4)
                    wc.FteAllowed(5) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_6, 3, 4)
                    wc.FteAllowed(6) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_7, 3, 4)
                    wc.FteAllowed(7) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_8, 3, 4)
                    wc.FteAllowed(8) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_9, 3, 4)
                    wc.FteAllowed(9) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_10, 3, 4)
                    wc.FteAllowed(10) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_11, 3, 4)
                    wc.FteAllowed(11) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_12, 3, 4)
                    wc.FteAllowed(12) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_13, 3, 4)
                    wc.FteAllowed(13) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_14, 3, 4)
                    wc.FteAllowed(14) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_15, 3, 4)
                    wc.FteAllowed(15) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_16, 3, 4)
                    wc.FteAllowed(16) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_17, 3, 4)
                    wc.FteAllowed(17) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_18, 3, 4)
                    wc.FteAllowed(18) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_19, 3, 4)
                    wc.FteAllowed(19) = QSSHPNET.COMP3ToVar(sHPInt.FteAllowed_20, 3, 4)

                    wc.FteAuditId = QSSHPNET.HPStrToVBStr(sHPInt.FteAuditId)
                    ' The time is converted with the argument 0, the same value the QDBI branch
                    ' passes to its time helper.
                    wc.FteAuditDate = QSSHPNET.COMPToVBDate(sHPInt.FteAuditDate)
                    wc.FteAuditTime = QSSHPNET.COMPToVar(sHPInt.FteAuditTime, 0)
                End If

                ' The result is assigned only after every field has converted, so vntRetVal is
                ' never returned half built.
                vntRetVal = wc

            Catch excError As Exception

                ' The modal message box appears before the rethrow and waits for the user, so when
                ' records are processed in a loop, each failing record pauses there until the box
                ' is dismissed.
                MsgBox("Error in Public FromString.  Class>" & "PERPAY" & _
                    " and structure>" & "M_FTE_TABLE" & ".  message>" & _
                    excError.Message.ToString & "<stacktrace>" & _
                    excError.StackTrace.ToString)

                ' The new ApplicationException carries the original message and stack trace only
                ' as text, with no inner exception. Callers that catch it see ApplicationException
                ' whatever the original failure was.
                Throw New ApplicationException( _
                    "Error in Public FromString.  Class>" & "PERPAY" & _
                    " and structure>" & "M_FTE_TABLE" & ".  message>" & _
                    excError.Message.ToString & "<stacktrace>" & _
                    excError.StackTrace.ToString)

            End Try

            ' Reached only when the Try completes, because the Catch always throws.
            Return vntRetVal

        End Function

        ''' <summary>
        ''' Converts Me, not obj, and never reads obj. The caller must call this on the record it
        ''' wants turned into a string, in the layout named by DataFormatString.
        ''' </summary>
        Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The format string is passed through unchanged, so AsString does any normalising or
            ' branching on it.
            Return Me.AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' The structure returned by FromString is boxed into the interface type, so the caller
        ''' gets a value separate from the one this method was called on.
        ''' </summary>
        Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' Named arguments forward both inputs unchanged, so the QDBI test and the error
            ' reporting are the same as for a direct FromString call.
            Return Me.FromString(str:=str, DataFormatString:=DataFormatString)

        End Function

    End Structure

End Class
