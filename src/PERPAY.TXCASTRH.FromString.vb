' Converts one record string into a new TXCASTRH value, reading it in one of two source layouts
' picked by a format name. The string is first parsed into an intermediate record: sQDBIInt for
' the name "QDBI", and sHPInt for any other name. Each field of that record is then converted by a
' QSSHPNET routine and copied into a fresh TXCASTRH. Both paths fill the same fields: two dates,
' three text fields and eighteen twelve-element arrays. Two of those arrays are converted with a
' second argument of 0 and sixteen with 6. Any exception is shown in a message box and rethrown as
' an ApplicationException, so a caller never receives a half-converted record; Option Strict Off
' also lets the converter results be assigned to these fields without compile-time checks on
' narrowing or late binding.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPDB
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY

    '  This class is designed to represent the TXCASTRH structure as defined in the PERPAY database
    '  This file contains the functionality of the structure

    Partial Public Structure TXCASTRH

        Implements IMasterfileRetriever

        ''' <summary>
        ''' Takes the raw record text in str and a layout name in DataFormatString, and returns a
        ''' newly built TXCASTRH rather than changing the value it is called on. As a side effect,
        ''' parsing overwrites sQDBIInt or sHPInt, depending on the layout. The method does no
        ''' length or content check of its own on str, so a string that does not fit the chosen
        ''' layout only shows up as an exception from the parser or from a converter.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXCASTRH

            ' The Try covers the whole body, parse call included. A failure in the intermediate
            ' parser, in any QSSHPNET converter, or in an array index all reach the same Catch and
            ' end in the same ApplicationException.
            Try

                ' Every converted value goes into this local, which is handed back only after the
                ' whole Select has finished. Each array on it is written at indexes 0 through 11,
                ' so each one must already exist with at least twelve elements once this
                ' constructor returns. If not, the first indexed assignment throws and control
                ' passes to the Catch.
                Dim retStruct As New TXCASTRH(Nothing)
                ' The format name is upper-cased and stripped of leading and trailing spaces
                ' before matching, so " qdbi " and "Qdbi" both select the QDBI branch. Any other
                ' text, including an empty or Nothing name or an inner variation such as "Q DBI",
                ' falls through to Case Else. In other words, the COMP-converting branch is the
                ' default for every unrecognised name.
                Select Case Trim(UCase(DataFormatString))
                    '  The unsigned number layout
                    Case "QDBI"
                        ' The string is parsed once, up front, into the QDBI intermediate record.
                        ' Every assignment below reads only from sQDBIInt, so this call must come
                        ' first. Because the result is stored back into sQDBIInt, that variable
                        ' still holds this record after the method returns, whether or not a later
                        ' conversion fails.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' Both date fields in this branch go through HPUnsignedNumToVBDate. The
                        ' default branch uses COMPToVBDate instead, so the two branches differ
                        ' only in which converter family reads each numeric or date field.
                        retStruct.TxcastrhEffDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.TxcastrhEffDate)
                        retStruct.TxcastrhAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.TxcastrhAuditDate)
                        ' All three text fields use HPStrToVBStr in both branches. Text handling
                        ' does not depend on the layout, and a change to it has to be made in both
                        ' places to keep the branches consistent.
                        retStruct.TxcastrhAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.TxcastrhAuditId)
                        retStruct.TxcastrhDesc = QSSHPNET.HPStrToVBStr(sQDBIInt.TxcastrhDesc)
                        retStruct.TxcastrhRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.TxcastrhRfu)
                        ' Each array is filled from twelve separately named members, where member
                        ' suffix n lands at index n − 1. For example, TxcastrhServBeg_1 goes to
                        ' TxcastrhServBeg(0) and TxcastrhServBeg_12 goes to TxcastrhServBeg(11).
                        ' ServBeg and ServEnd are the only arrays converted with a second argument
                        ' of 0.
                        retStruct.TxcastrhServBeg(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServBeg_1, 0)
                        retStruct.TxcastrhServBeg(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServBeg_2, 0)
                        retStruct.TxcastrhServBeg(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServBeg_3, 0)
                        retStruct.TxcastrhServBeg(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServBeg_4, 0)
                        retStruct.TxcastrhServBeg(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServBeg_5, 0)
                        retStruct.TxcastrhServBeg(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServBeg_6, 0)
                        retStruct.TxcastrhServBeg(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServBeg_7, 0)
                        retStruct.TxcastrhServBeg(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServBeg_8, 0)
                        retStruct.TxcastrhServBeg(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServBeg_9, 0)
                        retStruct.TxcastrhServBeg(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServBeg_10, 0)
                        retStruct.TxcastrhServBeg(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServBeg_11, 0)
                        retStruct.TxcastrhServBeg(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServBeg_12, 0)
                        ' ServEnd uses the same suffix-to-index rule and the same 0 argument as
                        ' ServBeg. Entry k of both arrays therefore comes from the same numbered
                        ' slot k + 1 of the parsed record, which keeps the two arrays aligned
                        ' index for index.
                        retStruct.TxcastrhServEnd(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServEnd_1, 0)
                        retStruct.TxcastrhServEnd(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServEnd_2, 0)
                        retStruct.TxcastrhServEnd(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServEnd_3, 0)
                        retStruct.TxcastrhServEnd(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServEnd_4, 0)
                        retStruct.TxcastrhServEnd(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServEnd_5, 0)
                        retStruct.TxcastrhServEnd(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServEnd_6, 0)
                        retStruct.TxcastrhServEnd(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServEnd_7, 0)
                        retStruct.TxcastrhServEnd(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServEnd_8, 0)
                        retStruct.TxcastrhServEnd(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServEnd_9, 0)
                        retStruct.TxcastrhServEnd(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServEnd_10, 0)
                        retStruct.TxcastrhServEnd(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServEnd_11, 0)
                        retStruct.TxcastrhServEnd(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhServEnd_12, 0)
                        ' From EeRate onward, every array is converted with 6 as the second
                        ' argument instead of the 0 used for ServBeg and ServEnd. The argument is
                        ' passed straight to HPUnsignedNumToVar. Changing it for one array alone
                        ' would make that array convert differently from the rest.
                        retStruct.TxcastrhEeRate(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEeRate_1, 6)
                        retStruct.TxcastrhEeRate(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEeRate_2, 6)
                        retStruct.TxcastrhEeRate(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEeRate_3, 6)
                        retStruct.TxcastrhEeRate(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEeRate_4, 6)
                        retStruct.TxcastrhEeRate(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEeRate_5, 6)
                        retStruct.TxcastrhEeRate(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEeRate_6, 6)
                        retStruct.TxcastrhEeRate(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEeRate_7, 6)
                        retStruct.TxcastrhEeRate(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEeRate_8, 6)
                        retStruct.TxcastrhEeRate(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEeRate_9, 6)
                        retStruct.TxcastrhEeRate(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEeRate_10, 6)
                        retStruct.TxcastrhEeRate(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEeRate_11, 6)
                        retStruct.TxcastrhEeRate(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEeRate_12, 6)
                        ' ErRate follows the same pattern, so ErRate_7, for example, lands in
                        ' ErRate(6). Each assignment is independent of the others, so their order
                        ' within the branch does not matter once the parse above has run.
                        retStruct.TxcastrhErRate(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhErRate_1, 6)
                        retStruct.TxcastrhErRate(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhErRate_2, 6)
                        retStruct.TxcastrhErRate(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhErRate_3, 6)
                        retStruct.TxcastrhErRate(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhErRate_4, 6)
                        retStruct.TxcastrhErRate(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhErRate_5, 6)
                        retStruct.TxcastrhErRate(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhErRate_6, 6)
                        retStruct.TxcastrhErRate(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhErRate_7, 6)
                        retStruct.TxcastrhErRate(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhErRate_8, 6)
                        retStruct.TxcastrhErRate(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhErRate_9, 6)
                        retStruct.TxcastrhErRate(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhErRate_10, 6)
                        retStruct.TxcastrhErRate(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhErRate_11, 6)
                        retStruct.TxcastrhErRate(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhErRate_12, 6)
                        ' RwErRate uses the same 6 argument and the same suffix n to index n − 1
                        ' rule. A suffix copied wrongly here would put a value into the wrong slot
                        ' with no error, since every index from 0 to 11 is valid.
                        retStruct.TxcastrhRwErRate(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRwErRate_1, 6)
                        retStruct.TxcastrhRwErRate(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRwErRate_2, 6)
                        retStruct.TxcastrhRwErRate(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRwErRate_3, 6)
                        retStruct.TxcastrhRwErRate(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRwErRate_4, 6)
                        retStruct.TxcastrhRwErRate(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRwErRate_5, 6)
                        retStruct.TxcastrhRwErRate(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRwErRate_6, 6)
                        retStruct.TxcastrhRwErRate(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRwErRate_7, 6)
                        retStruct.TxcastrhRwErRate(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRwErRate_8, 6)
                        retStruct.TxcastrhRwErRate(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRwErRate_9, 6)
                        retStruct.TxcastrhRwErRate(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRwErRate_10, 6)
                        retStruct.TxcastrhRwErRate(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRwErRate_11, 6)
                        retStruct.TxcastrhRwErRate(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRwErRate_12, 6)
                        ' EoErRate completes the first group of four rate arrays that share the 6
                        ' argument. Index 11, filled from suffix _12, is the highest index
                        ' written; any elements beyond it keep whatever the constructor left in
                        ' them.
                        retStruct.TxcastrhEoErRate(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEoErRate_1, 6)
                        retStruct.TxcastrhEoErRate(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEoErRate_2, 6)
                        retStruct.TxcastrhEoErRate(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEoErRate_3, 6)
                        retStruct.TxcastrhEoErRate(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEoErRate_4, 6)
                        retStruct.TxcastrhEoErRate(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEoErRate_5, 6)
                        retStruct.TxcastrhEoErRate(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEoErRate_6, 6)
                        retStruct.TxcastrhEoErRate(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEoErRate_7, 6)
                        retStruct.TxcastrhEoErRate(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEoErRate_8, 6)
                        retStruct.TxcastrhEoErRate(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEoErRate_9, 6)
                        retStruct.TxcastrhEoErRate(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEoErRate_10, 6)
                        retStruct.TxcastrhEoErRate(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEoErRate_11, 6)
                        retStruct.TxcastrhEoErRate(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhEoErRate_12, 6)
                        ' The DbsEeRate entries follow the same mapping, e.g. TxcastrhDbsEeRate_3
                        ' becomes TxcastrhDbsEeRate(2). Like every rate array, it reads only
                        ' sQDBIInt and nothing already written to retStruct.
                        retStruct.TxcastrhDbsEeRate(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsEeRate_1, 6)
                        retStruct.TxcastrhDbsEeRate(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsEeRate_2, 6)
                        retStruct.TxcastrhDbsEeRate(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsEeRate_3, 6)
                        retStruct.TxcastrhDbsEeRate(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsEeRate_4, 6)
                        retStruct.TxcastrhDbsEeRate(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsEeRate_5, 6)
                        retStruct.TxcastrhDbsEeRate(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsEeRate_6, 6)
                        retStruct.TxcastrhDbsEeRate(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsEeRate_7, 6)
                        retStruct.TxcastrhDbsEeRate(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsEeRate_8, 6)
                        retStruct.TxcastrhDbsEeRate(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsEeRate_9, 6)
                        retStruct.TxcastrhDbsEeRate(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsEeRate_10, 6)
                        retStruct.TxcastrhDbsEeRate(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsEeRate_11, 6)
                        retStruct.TxcastrhDbsEeRate(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsEeRate_12, 6)
                        ' DbsErRate pairs with DbsEeRate by index. Both are filled from
                        ' identically numbered members with the same converter and argument, so
                        ' entry k in each comes from slot k + 1.
                        retStruct.TxcastrhDbsErRate(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsErRate_1, 6)
                        retStruct.TxcastrhDbsErRate(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsErRate_2, 6)
                        retStruct.TxcastrhDbsErRate(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsErRate_3, 6)
                        retStruct.TxcastrhDbsErRate(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsErRate_4, 6)
                        retStruct.TxcastrhDbsErRate(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsErRate_5, 6)
                        retStruct.TxcastrhDbsErRate(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsErRate_6, 6)
                        retStruct.TxcastrhDbsErRate(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsErRate_7, 6)
                        retStruct.TxcastrhDbsErRate(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsErRate_8, 6)
                        retStruct.TxcastrhDbsErRate(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsErRate_9, 6)
                        retStruct.TxcastrhDbsErRate(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsErRate_10, 6)
                        retStruct.TxcastrhDbsErRate(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsErRate_11, 6)
                        retStruct.TxcastrhDbsErRate(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhDbsErRate_12, 6)
                        ' The New* arrays repeat, one for one, the names of the six rate arrays
                        ' above with a New prefix, and use the same converter and 6 argument.
                        ' NewEeRate(k) comes from TxcastrhNewEeRate_(k+1), just as EeRate(k) comes
                        ' from TxcastrhEeRate_(k+1).
                        retStruct.TxcastrhNewEeRate(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEeRate_1, 6)
                        retStruct.TxcastrhNewEeRate(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEeRate_2, 6)
                        retStruct.TxcastrhNewEeRate(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEeRate_3, 6)
                        retStruct.TxcastrhNewEeRate(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEeRate_4, 6)
                        retStruct.TxcastrhNewEeRate(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEeRate_5, 6)
                        retStruct.TxcastrhNewEeRate(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEeRate_6, 6)
                        retStruct.TxcastrhNewEeRate(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEeRate_7, 6)
                        retStruct.TxcastrhNewEeRate(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEeRate_8, 6)
                        retStruct.TxcastrhNewEeRate(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEeRate_9, 6)
                        retStruct.TxcastrhNewEeRate(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEeRate_10, 6)
                        retStruct.TxcastrhNewEeRate(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEeRate_11, 6)
                        retStruct.TxcastrhNewEeRate(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEeRate_12, 6)
                        ' NewErRate keeps the same per-index rule; for example,
                        ' TxcastrhNewErRate_10 lands in NewErRate(9). Adding another element to
                        ' any array would mean another numbered member and another line here, and
                        ' a matching line in the default branch.
                        retStruct.TxcastrhNewErRate(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewErRate_1, 6)
                        retStruct.TxcastrhNewErRate(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewErRate_2, 6)
                        retStruct.TxcastrhNewErRate(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewErRate_3, 6)
                        retStruct.TxcastrhNewErRate(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewErRate_4, 6)
                        retStruct.TxcastrhNewErRate(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewErRate_5, 6)
                        retStruct.TxcastrhNewErRate(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewErRate_6, 6)
                        retStruct.TxcastrhNewErRate(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewErRate_7, 6)
                        retStruct.TxcastrhNewErRate(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewErRate_8, 6)
                        retStruct.TxcastrhNewErRate(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewErRate_9, 6)
                        retStruct.TxcastrhNewErRate(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewErRate_10, 6)
                        retStruct.TxcastrhNewErRate(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewErRate_11, 6)
                        retStruct.TxcastrhNewErRate(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewErRate_12, 6)
                        ' NewRwErRate is converted exactly like RwErRate. Only the source member
                        ' names differ, so a change to one conversion usually belongs in its New
                        ' counterpart too, in both branches.
                        retStruct.TxcastrhNewRwErRate(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewRwErRate_1, 6)
                        retStruct.TxcastrhNewRwErRate(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewRwErRate_2, 6)
                        retStruct.TxcastrhNewRwErRate(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewRwErRate_3, 6)
                        retStruct.TxcastrhNewRwErRate(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewRwErRate_4, 6)
                        retStruct.TxcastrhNewRwErRate(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewRwErRate_5, 6)
                        retStruct.TxcastrhNewRwErRate(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewRwErRate_6, 6)
                        retStruct.TxcastrhNewRwErRate(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewRwErRate_7, 6)
                        retStruct.TxcastrhNewRwErRate(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewRwErRate_8, 6)
                        retStruct.TxcastrhNewRwErRate(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewRwErRate_9, 6)
                        retStruct.TxcastrhNewRwErRate(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewRwErRate_10, 6)
                        retStruct.TxcastrhNewRwErRate(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewRwErRate_11, 6)
                        retStruct.TxcastrhNewRwErRate(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewRwErRate_12, 6)
                        ' NewEoErRate mirrors EoErRate: twelve members, suffixes 1 to 12, indexes
                        ' 0 to 11, and argument 6 throughout.
                        retStruct.TxcastrhNewEoErRate(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEoErRate_1, 6)
                        retStruct.TxcastrhNewEoErRate(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEoErRate_2, 6)
                        retStruct.TxcastrhNewEoErRate(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEoErRate_3, 6)
                        retStruct.TxcastrhNewEoErRate(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEoErRate_4, 6)
                        retStruct.TxcastrhNewEoErRate(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEoErRate_5, 6)
                        retStruct.TxcastrhNewEoErRate(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEoErRate_6, 6)
                        retStruct.TxcastrhNewEoErRate(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEoErRate_7, 6)
                        retStruct.TxcastrhNewEoErRate(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEoErRate_8, 6)
                        retStruct.TxcastrhNewEoErRate(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEoErRate_9, 6)
                        retStruct.TxcastrhNewEoErRate(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEoErRate_10, 6)
                        retStruct.TxcastrhNewEoErRate(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEoErRate_11, 6)
                        retStruct.TxcastrhNewEoErRate(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewEoErRate_12, 6)
                        ' NewDbsEeRate follows the same layout; for example,
                        ' TxcastrhNewDbsEeRate_12 fills NewDbsEeRate(11), the last element
                        ' written.
                        retStruct.TxcastrhNewDbsEeRate(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsEeRate_1, 6)
                        retStruct.TxcastrhNewDbsEeRate(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsEeRate_2, 6)
                        retStruct.TxcastrhNewDbsEeRate(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsEeRate_3, 6)
                        retStruct.TxcastrhNewDbsEeRate(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsEeRate_4, 6)
                        retStruct.TxcastrhNewDbsEeRate(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsEeRate_5, 6)
                        retStruct.TxcastrhNewDbsEeRate(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsEeRate_6, 6)
                        retStruct.TxcastrhNewDbsEeRate(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsEeRate_7, 6)
                        retStruct.TxcastrhNewDbsEeRate(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsEeRate_8, 6)
                        retStruct.TxcastrhNewDbsEeRate(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsEeRate_9, 6)
                        retStruct.TxcastrhNewDbsEeRate(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsEeRate_10, 6)
                        retStruct.TxcastrhNewDbsEeRate(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsEeRate_11, 6)
                        retStruct.TxcastrhNewDbsEeRate(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsEeRate_12, 6)
                        ' NewDbsErRate is the last of the New* arrays. After it, this branch has
                        ' written six original rate arrays and their six New counterparts, 144
                        ' values in all.
                        retStruct.TxcastrhNewDbsErRate(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsErRate_1, 6)
                        retStruct.TxcastrhNewDbsErRate(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsErRate_2, 6)
                        retStruct.TxcastrhNewDbsErRate(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsErRate_3, 6)
                        retStruct.TxcastrhNewDbsErRate(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsErRate_4, 6)
                        retStruct.TxcastrhNewDbsErRate(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsErRate_5, 6)
                        retStruct.TxcastrhNewDbsErRate(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsErRate_6, 6)
                        retStruct.TxcastrhNewDbsErRate(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsErRate_7, 6)
                        retStruct.TxcastrhNewDbsErRate(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsErRate_8, 6)
                        retStruct.TxcastrhNewDbsErRate(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsErRate_9, 6)
                        retStruct.TxcastrhNewDbsErRate(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsErRate_10, 6)
                        retStruct.TxcastrhNewDbsErRate(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsErRate_11, 6)
                        retStruct.TxcastrhNewDbsErRate(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhNewDbsErRate_12, 6)
                        ' Four RfuRate arrays follow, still with argument 6. They are read from
                        ' sQDBIInt and written to retStruct in exactly the same way as the named
                        ' rate arrays, with no special handling.
                        retStruct.TxcastrhRfuRate1(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate1_1, 6)
                        retStruct.TxcastrhRfuRate1(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate1_2, 6)
                        retStruct.TxcastrhRfuRate1(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate1_3, 6)
                        retStruct.TxcastrhRfuRate1(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate1_4, 6)
                        retStruct.TxcastrhRfuRate1(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate1_5, 6)
                        retStruct.TxcastrhRfuRate1(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate1_6, 6)
                        retStruct.TxcastrhRfuRate1(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate1_7, 6)
                        retStruct.TxcastrhRfuRate1(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate1_8, 6)
                        retStruct.TxcastrhRfuRate1(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate1_9, 6)
                        retStruct.TxcastrhRfuRate1(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate1_10, 6)
                        retStruct.TxcastrhRfuRate1(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate1_11, 6)
                        retStruct.TxcastrhRfuRate1(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate1_12, 6)
                        ' RfuRate2 uses the same index rule; TxcastrhRfuRate2_5, for example,
                        ' fills RfuRate2(4).
                        retStruct.TxcastrhRfuRate2(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate2_1, 6)
                        retStruct.TxcastrhRfuRate2(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate2_2, 6)
                        retStruct.TxcastrhRfuRate2(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate2_3, 6)
                        retStruct.TxcastrhRfuRate2(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate2_4, 6)
                        retStruct.TxcastrhRfuRate2(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate2_5, 6)
                        retStruct.TxcastrhRfuRate2(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate2_6, 6)
                        retStruct.TxcastrhRfuRate2(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate2_7, 6)
                        retStruct.TxcastrhRfuRate2(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate2_8, 6)
                        retStruct.TxcastrhRfuRate2(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate2_9, 6)
                        retStruct.TxcastrhRfuRate2(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate2_10, 6)
                        retStruct.TxcastrhRfuRate2(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate2_11, 6)
                        retStruct.TxcastrhRfuRate2(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate2_12, 6)
                        ' RfuRate3 follows the same numbering and argument as the other Rfu
                        ' arrays, so all four stay in the same form.
                        retStruct.TxcastrhRfuRate3(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate3_1, 6)
                        retStruct.TxcastrhRfuRate3(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate3_2, 6)
                        retStruct.TxcastrhRfuRate3(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate3_3, 6)
                        retStruct.TxcastrhRfuRate3(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate3_4, 6)
                        retStruct.TxcastrhRfuRate3(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate3_5, 6)
                        retStruct.TxcastrhRfuRate3(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate3_6, 6)
                        retStruct.TxcastrhRfuRate3(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate3_7, 6)
                        retStruct.TxcastrhRfuRate3(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate3_8, 6)
                        retStruct.TxcastrhRfuRate3(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate3_9, 6)
                        retStruct.TxcastrhRfuRate3(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate3_10, 6)
                        retStruct.TxcastrhRfuRate3(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate3_11, 6)
                        retStruct.TxcastrhRfuRate3(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate3_12, 6)
                        ' RfuRate4 is the last array in this branch. Altogether the branch writes
                        ' 221 values: two dates, three strings and eighteen arrays of twelve. The
                        ' default branch must write the same 221 for both layouts to produce a
                        ' fully filled TXCASTRH.
                        retStruct.TxcastrhRfuRate4(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate4_1, 6)
                        retStruct.TxcastrhRfuRate4(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate4_2, 6)
                        retStruct.TxcastrhRfuRate4(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate4_3, 6)
                        retStruct.TxcastrhRfuRate4(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate4_4, 6)
                        retStruct.TxcastrhRfuRate4(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate4_5, 6)
                        retStruct.TxcastrhRfuRate4(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate4_6, 6)
                        retStruct.TxcastrhRfuRate4(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate4_7, 6)
                        retStruct.TxcastrhRfuRate4(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate4_8, 6)
                        retStruct.TxcastrhRfuRate4(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate4_9, 6)
                        retStruct.TxcastrhRfuRate4(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate4_10, 6)
                        retStruct.TxcastrhRfuRate4(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate4_11, 6)
                        retStruct.TxcastrhRfuRate4(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcastrhRfuRate4_12, 6)
                        '  The default - a COMP value
                    Case Else
                        '  Get a properly HP version
                        sHPInt = sHPInt.FromString(str)


                        ' In the default branch the string is parsed into sHPInt, and the two
                        ' dates are converted with COMPToVBDate instead of HPUnsignedNumToVBDate.
                        ' The parse just above must run before these reads, for the same reason as
                        ' in the QDBI branch.
                        retStruct.TxcastrhEffDate = QSSHPNET.COMPToVBDate(sHPInt.TxcastrhEffDate)
                        retStruct.TxcastrhAuditDate = QSSHPNET.COMPToVBDate(sHPInt.TxcastrhAuditDate)
                        ' The text fields use the same HPStrToVBStr routine as the QDBI branch,
                        ' reading from sHPInt instead of sQDBIInt. Switching the layout name
                        ' therefore never changes how text is converted.
                        retStruct.TxcastrhAuditId = QSSHPNET.HPStrToVBStr(sHPInt.TxcastrhAuditId)
                        retStruct.TxcastrhDesc = QSSHPNET.HPStrToVBStr(sHPInt.TxcastrhDesc)
                        retStruct.TxcastrhRfu = QSSHPNET.HPStrToVBStr(sHPInt.TxcastrhRfu)
                        ' ServBeg is filled here with COMPToVar and the same 0 argument the QDBI
                        ' branch passes to HPUnsignedNumToVar. The suffix n to index n − 1 rule is
                        ' the same too: for example, TxcastrhServBeg_4 lands in ServBeg(3).
                        retStruct.TxcastrhServBeg(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServBeg_1, 0)
                        retStruct.TxcastrhServBeg(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServBeg_2, 0)
                        retStruct.TxcastrhServBeg(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServBeg_3, 0)
                        retStruct.TxcastrhServBeg(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServBeg_4, 0)
                        retStruct.TxcastrhServBeg(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServBeg_5, 0)
                        retStruct.TxcastrhServBeg(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServBeg_6, 0)
                        retStruct.TxcastrhServBeg(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServBeg_7, 0)
                        retStruct.TxcastrhServBeg(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServBeg_8, 0)
                        retStruct.TxcastrhServBeg(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServBeg_9, 0)
                        retStruct.TxcastrhServBeg(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServBeg_10, 0)
                        retStruct.TxcastrhServBeg(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServBeg_11, 0)
                        retStruct.TxcastrhServBeg(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServBeg_12, 0)
                        ' ServEnd keeps the 0 argument and the same index pairing with ServBeg as
                        ' in the QDBI branch, so the two branches give arrays of the same shape.
                        retStruct.TxcastrhServEnd(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServEnd_1, 0)
                        retStruct.TxcastrhServEnd(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServEnd_2, 0)
                        retStruct.TxcastrhServEnd(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServEnd_3, 0)
                        retStruct.TxcastrhServEnd(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServEnd_4, 0)
                        retStruct.TxcastrhServEnd(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServEnd_5, 0)
                        retStruct.TxcastrhServEnd(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServEnd_6, 0)
                        retStruct.TxcastrhServEnd(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServEnd_7, 0)
                        retStruct.TxcastrhServEnd(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServEnd_8, 0)
                        retStruct.TxcastrhServEnd(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServEnd_9, 0)
                        retStruct.TxcastrhServEnd(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServEnd_10, 0)
                        retStruct.TxcastrhServEnd(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServEnd_11, 0)
                        retStruct.TxcastrhServEnd(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhServEnd_12, 0)
                        ' From here every rate array uses COMPToVar with 6, matching the QDBI
                        ' branch's 6. If the argument changes for an array in one branch, the
                        ' matching array in the other branch must change with it, or the two
                        ' layouts will convert differently.
                        retStruct.TxcastrhEeRate(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEeRate_1, 6)
                        retStruct.TxcastrhEeRate(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEeRate_2, 6)
                        retStruct.TxcastrhEeRate(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEeRate_3, 6)
                        retStruct.TxcastrhEeRate(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEeRate_4, 6)
                        retStruct.TxcastrhEeRate(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEeRate_5, 6)
                        retStruct.TxcastrhEeRate(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEeRate_6, 6)
                        retStruct.TxcastrhEeRate(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEeRate_7, 6)
                        retStruct.TxcastrhEeRate(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEeRate_8, 6)
                        retStruct.TxcastrhEeRate(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEeRate_9, 6)
                        retStruct.TxcastrhEeRate(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEeRate_10, 6)
                        retStruct.TxcastrhEeRate(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEeRate_11, 6)
                        retStruct.TxcastrhEeRate(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEeRate_12, 6)
                        ' ErRate in this branch follows the QDBI version exactly except for the
                        ' converter; for example, TxcastrhErRate_1 goes to ErRate(0).
                        retStruct.TxcastrhErRate(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhErRate_1, 6)
                        retStruct.TxcastrhErRate(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhErRate_2, 6)
                        retStruct.TxcastrhErRate(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhErRate_3, 6)
                        retStruct.TxcastrhErRate(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhErRate_4, 6)
                        retStruct.TxcastrhErRate(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhErRate_5, 6)
                        retStruct.TxcastrhErRate(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhErRate_6, 6)
                        retStruct.TxcastrhErRate(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhErRate_7, 6)
                        retStruct.TxcastrhErRate(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhErRate_8, 6)
                        retStruct.TxcastrhErRate(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhErRate_9, 6)
                        retStruct.TxcastrhErRate(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhErRate_10, 6)
                        retStruct.TxcastrhErRate(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhErRate_11, 6)
                        retStruct.TxcastrhErRate(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhErRate_12, 6)
                        ' RwErRate follows the same rule; the one difference from its QDBI
                        ' counterpart is the COMPToVar call.
                        retStruct.TxcastrhRwErRate(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRwErRate_1, 6)
                        retStruct.TxcastrhRwErRate(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRwErRate_2, 6)
                        retStruct.TxcastrhRwErRate(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRwErRate_3, 6)
                        retStruct.TxcastrhRwErRate(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRwErRate_4, 6)
                        retStruct.TxcastrhRwErRate(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRwErRate_5, 6)
                        retStruct.TxcastrhRwErRate(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRwErRate_6, 6)
                        retStruct.TxcastrhRwErRate(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRwErRate_7, 6)
                        retStruct.TxcastrhRwErRate(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRwErRate_8, 6)
                        retStruct.TxcastrhRwErRate(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRwErRate_9, 6)
                        retStruct.TxcastrhRwErRate(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRwErRate_10, 6)
                        retStruct.TxcastrhRwErRate(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRwErRate_11, 6)
                        retStruct.TxcastrhRwErRate(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRwErRate_12, 6)
                        ' EoErRate fills indexes 0 to 11 from suffixes 1 to 12 of sHPInt. The
                        ' pattern is the same as in the QDBI branch.
                        retStruct.TxcastrhEoErRate(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEoErRate_1, 6)
                        retStruct.TxcastrhEoErRate(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEoErRate_2, 6)
                        retStruct.TxcastrhEoErRate(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEoErRate_3, 6)
                        retStruct.TxcastrhEoErRate(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEoErRate_4, 6)
                        retStruct.TxcastrhEoErRate(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEoErRate_5, 6)
                        retStruct.TxcastrhEoErRate(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEoErRate_6, 6)
                        retStruct.TxcastrhEoErRate(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEoErRate_7, 6)
                        retStruct.TxcastrhEoErRate(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEoErRate_8, 6)
                        retStruct.TxcastrhEoErRate(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEoErRate_9, 6)
                        retStruct.TxcastrhEoErRate(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEoErRate_10, 6)
                        retStruct.TxcastrhEoErRate(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEoErRate_11, 6)
                        retStruct.TxcastrhEoErRate(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhEoErRate_12, 6)
                        ' DbsEeRate here mirrors the QDBI branch; for example, TxcastrhDbsEeRate_8
                        ' lands in DbsEeRate(7).
                        retStruct.TxcastrhDbsEeRate(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsEeRate_1, 6)
                        retStruct.TxcastrhDbsEeRate(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsEeRate_2, 6)
                        retStruct.TxcastrhDbsEeRate(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsEeRate_3, 6)
                        retStruct.TxcastrhDbsEeRate(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsEeRate_4, 6)
                        retStruct.TxcastrhDbsEeRate(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsEeRate_5, 6)
                        retStruct.TxcastrhDbsEeRate(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsEeRate_6, 6)
                        retStruct.TxcastrhDbsEeRate(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsEeRate_7, 6)
                        retStruct.TxcastrhDbsEeRate(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsEeRate_8, 6)
                        retStruct.TxcastrhDbsEeRate(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsEeRate_9, 6)
                        retStruct.TxcastrhDbsEeRate(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsEeRate_10, 6)
                        retStruct.TxcastrhDbsEeRate(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsEeRate_11, 6)
                        retStruct.TxcastrhDbsEeRate(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsEeRate_12, 6)
                        ' DbsErRate stays index-aligned with DbsEeRate, as in the other branch:
                        ' both come from identically numbered sHPInt members.
                        retStruct.TxcastrhDbsErRate(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsErRate_1, 6)
                        retStruct.TxcastrhDbsErRate(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsErRate_2, 6)
                        retStruct.TxcastrhDbsErRate(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsErRate_3, 6)
                        retStruct.TxcastrhDbsErRate(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsErRate_4, 6)
                        retStruct.TxcastrhDbsErRate(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsErRate_5, 6)
                        retStruct.TxcastrhDbsErRate(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsErRate_6, 6)
                        retStruct.TxcastrhDbsErRate(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsErRate_7, 6)
                        retStruct.TxcastrhDbsErRate(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsErRate_8, 6)
                        retStruct.TxcastrhDbsErRate(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsErRate_9, 6)
                        retStruct.TxcastrhDbsErRate(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsErRate_10, 6)
                        retStruct.TxcastrhDbsErRate(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsErRate_11, 6)
                        retStruct.TxcastrhDbsErRate(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhDbsErRate_12, 6)
                        ' The New* rate arrays begin here, in the same order and with the same 6
                        ' argument as in the QDBI branch, so the two branches can be compared line
                        ' for line.
                        retStruct.TxcastrhNewEeRate(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEeRate_1, 6)
                        retStruct.TxcastrhNewEeRate(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEeRate_2, 6)
                        retStruct.TxcastrhNewEeRate(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEeRate_3, 6)
                        retStruct.TxcastrhNewEeRate(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEeRate_4, 6)
                        retStruct.TxcastrhNewEeRate(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEeRate_5, 6)
                        retStruct.TxcastrhNewEeRate(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEeRate_6, 6)
                        retStruct.TxcastrhNewEeRate(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEeRate_7, 6)
                        retStruct.TxcastrhNewEeRate(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEeRate_8, 6)
                        retStruct.TxcastrhNewEeRate(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEeRate_9, 6)
                        retStruct.TxcastrhNewEeRate(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEeRate_10, 6)
                        retStruct.TxcastrhNewEeRate(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEeRate_11, 6)
                        retStruct.TxcastrhNewEeRate(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEeRate_12, 6)
                        ' NewErRate follows the same mapping; for example, TxcastrhNewErRate_2
                        ' becomes NewErRate(1).
                        retStruct.TxcastrhNewErRate(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewErRate_1, 6)
                        retStruct.TxcastrhNewErRate(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewErRate_2, 6)
                        retStruct.TxcastrhNewErRate(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewErRate_3, 6)
                        retStruct.TxcastrhNewErRate(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewErRate_4, 6)
                        retStruct.TxcastrhNewErRate(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewErRate_5, 6)
                        retStruct.TxcastrhNewErRate(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewErRate_6, 6)
                        retStruct.TxcastrhNewErRate(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewErRate_7, 6)
                        retStruct.TxcastrhNewErRate(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewErRate_8, 6)
                        retStruct.TxcastrhNewErRate(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewErRate_9, 6)
                        retStruct.TxcastrhNewErRate(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewErRate_10, 6)
                        retStruct.TxcastrhNewErRate(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewErRate_11, 6)
                        retStruct.TxcastrhNewErRate(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewErRate_12, 6)
                        ' NewRwErRate here matches its QDBI counterpart in index rule and
                        ' argument, and reads only from sHPInt.
                        retStruct.TxcastrhNewRwErRate(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewRwErRate_1, 6)
                        retStruct.TxcastrhNewRwErRate(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewRwErRate_2, 6)
                        retStruct.TxcastrhNewRwErRate(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewRwErRate_3, 6)
                        retStruct.TxcastrhNewRwErRate(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewRwErRate_4, 6)
                        retStruct.TxcastrhNewRwErRate(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewRwErRate_5, 6)
                        retStruct.TxcastrhNewRwErRate(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewRwErRate_6, 6)
                        retStruct.TxcastrhNewRwErRate(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewRwErRate_7, 6)
                        retStruct.TxcastrhNewRwErRate(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewRwErRate_8, 6)
                        retStruct.TxcastrhNewRwErRate(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewRwErRate_9, 6)
                        retStruct.TxcastrhNewRwErRate(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewRwErRate_10, 6)
                        retStruct.TxcastrhNewRwErRate(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewRwErRate_11, 6)
                        retStruct.TxcastrhNewRwErRate(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewRwErRate_12, 6)
                        ' NewEoErRate is filled the same way: twelve COMPToVar calls, with suffix
                        ' n going to index n − 1.
                        retStruct.TxcastrhNewEoErRate(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEoErRate_1, 6)
                        retStruct.TxcastrhNewEoErRate(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEoErRate_2, 6)
                        retStruct.TxcastrhNewEoErRate(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEoErRate_3, 6)
                        retStruct.TxcastrhNewEoErRate(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEoErRate_4, 6)
                        retStruct.TxcastrhNewEoErRate(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEoErRate_5, 6)
                        retStruct.TxcastrhNewEoErRate(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEoErRate_6, 6)
                        retStruct.TxcastrhNewEoErRate(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEoErRate_7, 6)
                        retStruct.TxcastrhNewEoErRate(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEoErRate_8, 6)
                        retStruct.TxcastrhNewEoErRate(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEoErRate_9, 6)
                        retStruct.TxcastrhNewEoErRate(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEoErRate_10, 6)
                        retStruct.TxcastrhNewEoErRate(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEoErRate_11, 6)
                        retStruct.TxcastrhNewEoErRate(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewEoErRate_12, 6)
                        ' NewDbsEeRate follows the same pattern; for example,
                        ' TxcastrhNewDbsEeRate_6 lands in NewDbsEeRate(5).
                        retStruct.TxcastrhNewDbsEeRate(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsEeRate_1, 6)
                        retStruct.TxcastrhNewDbsEeRate(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsEeRate_2, 6)
                        retStruct.TxcastrhNewDbsEeRate(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsEeRate_3, 6)
                        retStruct.TxcastrhNewDbsEeRate(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsEeRate_4, 6)
                        retStruct.TxcastrhNewDbsEeRate(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsEeRate_5, 6)
                        retStruct.TxcastrhNewDbsEeRate(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsEeRate_6, 6)
                        retStruct.TxcastrhNewDbsEeRate(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsEeRate_7, 6)
                        retStruct.TxcastrhNewDbsEeRate(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsEeRate_8, 6)
                        retStruct.TxcastrhNewDbsEeRate(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsEeRate_9, 6)
                        retStruct.TxcastrhNewDbsEeRate(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsEeRate_10, 6)
                        retStruct.TxcastrhNewDbsEeRate(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsEeRate_11, 6)
                        retStruct.TxcastrhNewDbsEeRate(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsEeRate_12, 6)
                        ' NewDbsErRate ends the New* group in this branch, again with 72 values
                        ' across its six arrays, matching the QDBI branch.
                        retStruct.TxcastrhNewDbsErRate(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsErRate_1, 6)
                        retStruct.TxcastrhNewDbsErRate(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsErRate_2, 6)
                        retStruct.TxcastrhNewDbsErRate(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsErRate_3, 6)
                        retStruct.TxcastrhNewDbsErRate(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsErRate_4, 6)
                        retStruct.TxcastrhNewDbsErRate(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsErRate_5, 6)
                        retStruct.TxcastrhNewDbsErRate(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsErRate_6, 6)
                        retStruct.TxcastrhNewDbsErRate(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsErRate_7, 6)
                        retStruct.TxcastrhNewDbsErRate(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsErRate_8, 6)
                        retStruct.TxcastrhNewDbsErRate(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsErRate_9, 6)
                        retStruct.TxcastrhNewDbsErRate(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsErRate_10, 6)
                        retStruct.TxcastrhNewDbsErRate(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsErRate_11, 6)
                        retStruct.TxcastrhNewDbsErRate(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhNewDbsErRate_12, 6)
                        ' The RfuRate arrays are converted with COMPToVar and argument 6, the same
                        ' way as every other rate array in this branch.
                        retStruct.TxcastrhRfuRate1(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate1_1, 6)
                        retStruct.TxcastrhRfuRate1(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate1_2, 6)
                        retStruct.TxcastrhRfuRate1(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate1_3, 6)
                        retStruct.TxcastrhRfuRate1(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate1_4, 6)
                        retStruct.TxcastrhRfuRate1(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate1_5, 6)
                        retStruct.TxcastrhRfuRate1(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate1_6, 6)
                        retStruct.TxcastrhRfuRate1(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate1_7, 6)
                        retStruct.TxcastrhRfuRate1(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate1_8, 6)
                        retStruct.TxcastrhRfuRate1(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate1_9, 6)
                        retStruct.TxcastrhRfuRate1(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate1_10, 6)
                        retStruct.TxcastrhRfuRate1(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate1_11, 6)
                        retStruct.TxcastrhRfuRate1(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate1_12, 6)
                        ' RfuRate2 uses the same index rule; for example, TxcastrhRfuRate2_11
                        ' fills RfuRate2(10).
                        retStruct.TxcastrhRfuRate2(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate2_1, 6)
                        retStruct.TxcastrhRfuRate2(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate2_2, 6)
                        retStruct.TxcastrhRfuRate2(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate2_3, 6)
                        retStruct.TxcastrhRfuRate2(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate2_4, 6)
                        retStruct.TxcastrhRfuRate2(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate2_5, 6)
                        retStruct.TxcastrhRfuRate2(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate2_6, 6)
                        retStruct.TxcastrhRfuRate2(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate2_7, 6)
                        retStruct.TxcastrhRfuRate2(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate2_8, 6)
                        retStruct.TxcastrhRfuRate2(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate2_9, 6)
                        retStruct.TxcastrhRfuRate2(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate2_10, 6)
                        retStruct.TxcastrhRfuRate2(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate2_11, 6)
                        retStruct.TxcastrhRfuRate2(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate2_12, 6)
                        ' RfuRate3 matches its QDBI counterpart apart from the converter.
                        retStruct.TxcastrhRfuRate3(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate3_1, 6)
                        retStruct.TxcastrhRfuRate3(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate3_2, 6)
                        retStruct.TxcastrhRfuRate3(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate3_3, 6)
                        retStruct.TxcastrhRfuRate3(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate3_4, 6)
                        retStruct.TxcastrhRfuRate3(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate3_5, 6)
                        retStruct.TxcastrhRfuRate3(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate3_6, 6)
                        retStruct.TxcastrhRfuRate3(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate3_7, 6)
                        retStruct.TxcastrhRfuRate3(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate3_8, 6)
                        retStruct.TxcastrhRfuRate3(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate3_9, 6)
                        retStruct.TxcastrhRfuRate3(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate3_10, 6)
                        retStruct.TxcastrhRfuRate3(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate3_11, 6)
                        retStruct.TxcastrhRfuRate3(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate3_12, 6)
                        ' RfuRate4 is the final array. Once its twelfth entry is written, this
                        ' branch has filled the same 221 values as the QDBI branch.
                        retStruct.TxcastrhRfuRate4(0) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate4_1, 6)
                        retStruct.TxcastrhRfuRate4(1) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate4_2, 6)
                        retStruct.TxcastrhRfuRate4(2) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate4_3, 6)
                        retStruct.TxcastrhRfuRate4(3) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate4_4, 6)
                        retStruct.TxcastrhRfuRate4(4) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate4_5, 6)
                        retStruct.TxcastrhRfuRate4(5) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate4_6, 6)
                        retStruct.TxcastrhRfuRate4(6) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate4_7, 6)
                        retStruct.TxcastrhRfuRate4(7) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate4_8, 6)
                        retStruct.TxcastrhRfuRate4(8) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate4_9, 6)
                        retStruct.TxcastrhRfuRate4(9) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate4_10, 6)
                        retStruct.TxcastrhRfuRate4(10) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate4_11, 6)
                        retStruct.TxcastrhRfuRate4(11) = QSSHPNET.COMPToVar(sHPInt.TxcastrhRfuRate4_12, 6)
                End Select
                ' Assigning to the function name sets the return value, and it runs only after one
                ' branch has completed every assignment. Because TXCASTRH is a Structure, the
                ' caller receives a copy of retStruct.
                FromString = retStruct
            Catch ex As Exception
                ' A modal message box is raised first, so the exception below is not thrown until
                ' the user dismisses the dialog. Its text names the class and structure and
                ' includes the original message and stack trace.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXCASTRH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The rethrown ApplicationException carries the original message and stack trace
                ' only as text inside its own message; the original exception is not attached as
                ' InnerException. A caller therefore sees ApplicationException whatever the
                ' underlying failure was, and must read the message to tell causes apart.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXCASTRH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure


End Class
