' Serialises this structure's fields into one fixed-width record string, in one of two layouts
' picked by a format name. A format of "QDBI" fills the sQDBIInt record, and any other format
' fills the sHPInt record. Each text field is checked for Nothing, padded to its field width,
' passed with that width to a QSSHPNET converter, and stored as a character array in the matching
' member of the chosen record. The date and time members go through numeric converters instead.
' The record's own AsString then gives the returned text. Any failure is shown in a message box
' and then rethrown as an ApplicationException, so callers never get a partial string.
Imports System.Data.SqlClient
Imports System.Runtime.Serialization.Formatters.Binary
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSnetBase.FileConst
Imports LorroZo.TELTANORNetBase.MBAKVaxMenu
Imports LorroZo.TELTANORNetBase.QSSXML
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
    Partial Public Structure M_ABT_AC_SCHED
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fills only the record for the requested layout, leaving the other record untouched, then
        ''' returns that record's string form. The two layouts hold the same fields in the same
        ''' order. They differ only in the width and converter used for AcsDiNo, the width of
        ''' AcsAuditId, and the converters for the audit date and time. Any change to a field's
        ''' width here must match the width the record structure expects for that member.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Assigned only at the end of a Try block. If anything fails, the Catch rethrows, so
            ' the return statement never runs with this left unset.
            Dim FileStr As String

            ' The format is upper-cased and trimmed before matching, so "qdbi" or " QDBI " also
            ' select the first layout. Every other value, including an empty string, falls through
            ' to Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Every member assigned in this block is overwritten on each call, so none
                        ' of these members keeps a value from an earlier call.
                        With sQDBIInt
                            ' Unlike the other text fields, AcsDiNo in this layout is three wide
                            ' and goes through InflateString with "0" passed as the fill argument
                            ' rather than through VBStrToHPStr. A value of "7" reaches it as "7"
                            ' followed by two spaces. Nothing becomes three spaces before the same
                            ' call.
                            If Not AcsDiNo Is Nothing Then .AcsDiNo = (QSSHPNET.InflateString(AcsDiNo.PadRight(3), 3, "0", False)).ToCharArray() Else .AcsDiNo = (QSSHPNET.InflateString(Space(3), 3, "0", False)).ToCharArray()
                            ' The pattern for every text field: PadRight(n) widens a short value
                            ' to n characters, so "A" becomes "A " for width 2. The same n is
                            ' passed to the converter. PadRight never shortens, so a value longer
                            ' than n reaches the converter unchanged. When the field is Nothing, n
                            ' spaces are used, so a missing value still takes up its full width.
                            If Not AcsCode Is Nothing Then .AcsCode = (QSSHPNET.VBStrToHPStr(AcsCode.PadRight(2), 2)).ToCharArray() Else .AcsCode = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            ' Width 30, so "SMITH" is passed as "SMITH" followed by 25 spaces.
                            If Not AcsName Is Nothing Then .AcsName = (QSSHPNET.VBStrToHPStr(AcsName.PadRight(30), 30)).ToCharArray() Else .AcsName = (QSSHPNET.VBStrToHPStr(Space(30), 30)).ToCharArray()
                            If Not AcsAbbrName Is Nothing Then .AcsAbbrName = (QSSHPNET.VBStrToHPStr(AcsAbbrName.PadRight(8), 8)).ToCharArray() Else .AcsAbbrName = (QSSHPNET.VBStrToHPStr(Space(8), 8)).ToCharArray()
                            If Not AcsRollCode Is Nothing Then .AcsRollCode = (QSSHPNET.VBStrToHPStr(AcsRollCode.PadRight(2), 2)).ToCharArray() Else .AcsRollCode = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            ' Array element i goes into member AcsLvgrp_(i+1): element 0 into
                            ' AcsLvgrp_1, and so on up to element 19 into AcsLvgrp_20. Each is two
                            ' characters wide. AcsLvgrp must hold at least 20 elements. A shorter
                            ' array raises IndexOutOfRangeException, and a Nothing array raises
                            ' NullReferenceException. Both end up in the Catch below. Only
                            ' individual elements that are Nothing are turned into blanks.
                            If Not AcsLvgrp(0) Is Nothing Then .AcsLvgrp_1 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(0).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_1 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(1) Is Nothing Then .AcsLvgrp_2 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(1).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_2 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(2) Is Nothing Then .AcsLvgrp_3 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(2).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_3 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(3) Is Nothing Then .AcsLvgrp_4 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(3).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_4 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(4) Is Nothing Then .AcsLvgrp_5 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(4).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_5 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(5) Is Nothing Then .AcsLvgrp_6 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(5).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_6 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(6) Is Nothing Then .AcsLvgrp_7 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(6).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_7 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(7) Is Nothing Then .AcsLvgrp_8 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(7).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_8 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(8) Is Nothing Then .AcsLvgrp_9 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(8).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_9 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(9) Is Nothing Then .AcsLvgrp_10 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(9).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_10 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(10) Is Nothing Then .AcsLvgrp_11 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(10).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_11 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(11) Is Nothing Then .AcsLvgrp_12 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(11).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_12 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(12) Is Nothing Then .AcsLvgrp_13 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(12).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_13 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(13) Is Nothing Then .AcsLvgrp_14 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(13).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_14 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(14) Is Nothing Then .AcsLvgrp_15 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(14).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_15 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(15) Is Nothing Then .AcsLvgrp_16 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(15).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_16 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(16) Is Nothing Then .AcsLvgrp_17 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(16).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_17 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(17) Is Nothing Then .AcsLvgrp_18 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(17).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_18 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(18) Is Nothing Then .AcsLvgrp_19 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(18).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_19 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(19) Is Nothing Then .AcsLvgrp_20 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(19).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_20 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            ' Twelve one-character indicators. Element 0 goes into AcsMonthInd_1,
                            ' and so on up to element 11 into AcsMonthInd_12. AcsMonthInd needs at
                            ' least 12 elements for the same reason as AcsLvgrp. An empty-string
                            ' element is padded to a single space, the same result as Nothing.
                            If Not AcsMonthInd(0) Is Nothing Then .AcsMonthInd_1 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(0).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_1 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(1) Is Nothing Then .AcsMonthInd_2 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(1).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_2 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(2) Is Nothing Then .AcsMonthInd_3 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(2).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_3 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(3) Is Nothing Then .AcsMonthInd_4 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(3).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_4 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(4) Is Nothing Then .AcsMonthInd_5 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(4).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_5 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(5) Is Nothing Then .AcsMonthInd_6 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(5).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_6 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(6) Is Nothing Then .AcsMonthInd_7 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(6).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_7 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(7) Is Nothing Then .AcsMonthInd_8 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(7).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_8 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(8) Is Nothing Then .AcsMonthInd_9 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(8).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_9 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(9) Is Nothing Then .AcsMonthInd_10 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(9).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_10 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(10) Is Nothing Then .AcsMonthInd_11 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(10).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_11 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(11) Is Nothing Then .AcsMonthInd_12 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(11).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_12 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            ' Eight characters wide in this layout but four in the other. An
                            ' eight-character id passed in the other layout is not shortened by
                            ' the padding step.
                            If Not AcsAuditId Is Nothing Then .AcsAuditId = (QSSHPNET.VBStrToHPStr(AcsAuditId.PadRight(8), 8)).ToCharArray() Else .AcsAuditId = (QSSHPNET.VBStrToHPStr(Space(8), 8)).ToCharArray()
                            ' The date gets no Nothing check and no width argument. Its conversion
                            ' and its length are left entirely to VBDateToHPUnsignedNum.
                            .AcsAuditDate = (QSSHPNET.VBDateToHPUnsignedNum(AcsAuditDate)).ToCharArray()
                            ' The time is passed with the same 8 and 0 arguments that the other
                            ' layout gives to VarToCOMP. Only the converter differs between the
                            ' two layouts.
                            .AcsAuditTime = (QSSHPNET.VarToHPUnsignedNum(AcsAuditTime, 8, 0)).ToCharArray()
                        End With
                        ' Runs only after every member above has been set. The string form is
                        ' built from the record as it stands at this point, so the order of the
                        ' assignments above does not affect the result.
                        FileStr = sQDBIInt.AsString()
                    Catch ex As Exception
                        ' MsgBox shows a dialog and waits for it to be dismissed before the next
                        ' line rethrows. The caller does not see the exception until then.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The exception is built from the message and stack trace text only, with
                        ' no inner exception attached. That text is the only record of the
                        ' original exception object's details.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Reached for every format string other than "QDBI" after trimming and
                ' upper-casing, including an empty string.
                Case Else
                    Try
                        ' Same field order and the same Nothing, padding and array-index rules as
                        ' the QDBI branch. Only the differences are noted below.
                        With sHPInt
                            ' AcsDiNo is two characters here and uses VBStrToHPStr. A value like
                            ' "7" is sent as "7 " rather than through the zero-fill call used for
                            ' QDBI.
                            If Not AcsDiNo Is Nothing Then .AcsDiNo = (QSSHPNET.VBStrToHPStr(AcsDiNo.PadRight(2), 2)).ToCharArray() Else .AcsDiNo = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsCode Is Nothing Then .AcsCode = (QSSHPNET.VBStrToHPStr(AcsCode.PadRight(2), 2)).ToCharArray() Else .AcsCode = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsName Is Nothing Then .AcsName = (QSSHPNET.VBStrToHPStr(AcsName.PadRight(30), 30)).ToCharArray() Else .AcsName = (QSSHPNET.VBStrToHPStr(Space(30), 30)).ToCharArray()
                            If Not AcsAbbrName Is Nothing Then .AcsAbbrName = (QSSHPNET.VBStrToHPStr(AcsAbbrName.PadRight(8), 8)).ToCharArray() Else .AcsAbbrName = (QSSHPNET.VBStrToHPStr(Space(8), 8)).ToCharArray()
                            If Not AcsRollCode Is Nothing Then .AcsRollCode = (QSSHPNET.VBStrToHPStr(AcsRollCode.PadRight(2), 2)).ToCharArray() Else .AcsRollCode = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            ' Same index-to-member mapping as the QDBI branch: element 0 goes into
                            ' AcsLvgrp_1, and so on up to element 19 into AcsLvgrp_20. AcsLvgrp
                            ' needs at least 20 elements here as well.
                            If Not AcsLvgrp(0) Is Nothing Then .AcsLvgrp_1 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(0).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_1 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(1) Is Nothing Then .AcsLvgrp_2 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(1).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_2 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(2) Is Nothing Then .AcsLvgrp_3 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(2).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_3 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(3) Is Nothing Then .AcsLvgrp_4 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(3).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_4 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(4) Is Nothing Then .AcsLvgrp_5 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(4).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_5 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(5) Is Nothing Then .AcsLvgrp_6 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(5).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_6 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(6) Is Nothing Then .AcsLvgrp_7 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(6).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_7 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(7) Is Nothing Then .AcsLvgrp_8 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(7).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_8 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(8) Is Nothing Then .AcsLvgrp_9 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(8).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_9 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(9) Is Nothing Then .AcsLvgrp_10 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(9).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_10 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(10) Is Nothing Then .AcsLvgrp_11 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(10).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_11 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(11) Is Nothing Then .AcsLvgrp_12 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(11).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_12 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(12) Is Nothing Then .AcsLvgrp_13 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(12).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_13 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(13) Is Nothing Then .AcsLvgrp_14 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(13).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_14 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(14) Is Nothing Then .AcsLvgrp_15 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(14).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_15 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(15) Is Nothing Then .AcsLvgrp_16 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(15).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_16 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(16) Is Nothing Then .AcsLvgrp_17 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(16).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_17 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(17) Is Nothing Then .AcsLvgrp_18 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(17).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_18 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(18) Is Nothing Then .AcsLvgrp_19 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(18).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_19 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            If Not AcsLvgrp(19) Is Nothing Then .AcsLvgrp_20 = (QSSHPNET.VBStrToHPStr(AcsLvgrp(19).PadRight(2), 2)).ToCharArray() Else .AcsLvgrp_20 = (QSSHPNET.VBStrToHPStr(Space(2), 2)).ToCharArray()
                            ' Same twelve one-character indicators as the QDBI branch, each padded
                            ' to a single space when empty or Nothing.
                            If Not AcsMonthInd(0) Is Nothing Then .AcsMonthInd_1 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(0).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_1 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(1) Is Nothing Then .AcsMonthInd_2 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(1).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_2 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(2) Is Nothing Then .AcsMonthInd_3 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(2).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_3 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(3) Is Nothing Then .AcsMonthInd_4 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(3).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_4 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(4) Is Nothing Then .AcsMonthInd_5 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(4).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_5 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(5) Is Nothing Then .AcsMonthInd_6 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(5).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_6 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(6) Is Nothing Then .AcsMonthInd_7 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(6).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_7 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(7) Is Nothing Then .AcsMonthInd_8 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(7).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_8 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(8) Is Nothing Then .AcsMonthInd_9 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(8).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_9 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(9) Is Nothing Then .AcsMonthInd_10 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(9).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_10 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(10) Is Nothing Then .AcsMonthInd_11 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(10).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_11 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            If Not AcsMonthInd(11) Is Nothing Then .AcsMonthInd_12 = (QSSHPNET.VBStrToHPStr(AcsMonthInd(11).PadRight(1), 1)).ToCharArray() Else .AcsMonthInd_12 = (QSSHPNET.VBStrToHPStr(Space(1), 1)).ToCharArray()
                            ' Four characters wide in this layout, so a short id such as "AB" is
                            ' sent as "AB" followed by two spaces.
                            If Not AcsAuditId Is Nothing Then .AcsAuditId = (QSSHPNET.VBStrToHPStr(AcsAuditId.PadRight(4), 4)).ToCharArray() Else .AcsAuditId = (QSSHPNET.VBStrToHPStr(Space(4), 4)).ToCharArray()
                            ' Uses VBDateToCOMP instead of VBDateToHPUnsignedNum. As in the other
                            ' branch, the date is not checked for Nothing and no width is passed.
                            .AcsAuditDate = (QSSHPNET.VBDateToCOMP(AcsAuditDate)).ToCharArray()
                            ' Same 8 and 0 arguments as the QDBI branch, given to VarToCOMP
                            ' instead.
                            .AcsAuditTime = (QSSHPNET.VarToCOMP(AcsAuditTime, 8, 0)).ToCharArray()
                        End With
                        ' The result comes from sHPInt's own AsString, so its length and layout
                        ' are whatever that record defines for the values set above.
                        FileStr = sHPInt.AsString()
                    Catch ex As Exception
                        ' The message text is identical to the QDBI branch, so neither the dialog
                        ' nor the rethrown exception says which layout failed. Only the stack
                        ' trace text can tell them apart.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

            ' Reached only when the selected branch finished without an exception, so FileStr
            ' always holds that branch's record string here.
            AsString = FileStr
        End Function

    End Structure


End Class
