Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
#Region "Structure Declarations"
    Partial Public Structure TXSIT41
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds a new TXSIT41 from one fixed-width record in str. DataFormatString chooses
        ''' between two raw layouts that hold the same fields in different encodings. Both branches
        ''' fill the same result fields, at the same array indexes and with the same scales, so
        ''' callers see one shape whichever layout was read.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXSIT41
            ' The Try wraps the constructor call and the raw parse as well as every field
            ' conversion, so an exception from any of them ends in the same Catch block and
            ' reaches the caller as the ApplicationException built there. str goes to the raw
            ' parser unchanged: this method checks neither its length nor whether it is Nothing,
            ' so a short, long or missing record is handled, or rejected, inside
            ' sQDBIInt.FromString or sHPInt.FromString. A caller that loops over many records and
            ' catches per record sees one message box for each record that fails.
            Try
                ' Every result starts as a fresh value, and any field not assigned below keeps
                ' whatever this constructor gives it. The five bracket arrays are written at
                ' indexes 0 through 29 below, so the constructor must leave each of them allocated
                ' with at least 30 elements. Otherwise the first write fails and ends in the Catch
                ' block.
                Dim strout As New TXSIT41(Nothing)

                ' The format name is matched after trimming and upper-casing, so " qdbi " selects
                ' the QDBI layout. Only that exact text selects it. Any other value, including an
                ' empty string or a misspelt name, falls to Case Else, and the record is read in
                ' the other layout with no check that the name was meant.
                Select Case Trim(UCase(DataFormatString))
                    ' A DataFormatString of Nothing also ends in Case Else, since after Trim and
                    ' UCase it cannot equal "QDBI". This is the only named Case, so a further
                    ' layout needs its own Case label ahead of Case Else, which has to stay the
                    ' last label in the Select.
                    Case "QDBI"
                        ' The raw QDBI record is parsed first and stored in sQDBIInt, which is not
                        ' a local, so it still holds the last parsed record after this call
                        ' returns. The conversions below read only from it, never from str
                        ' directly.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Inside this With, a name that starts with a dot, such as
                        ' .Txsit41EffDate, is a member of the raw record sQDBIInt, while a name
                        ' behind strout. is a member of the result. Both sides use the same field
                        ' names but hold different encodings, so dropping the strout. prefix on
                        ' the left of a line would assign into the raw record and leave the result
                        ' field at its constructed value.
                        With sQDBIInt
                            ' In this layout both dates go through HPUnsignedNumToVBDate. The
                            ' other branch uses COMPToVBDate for the same two fields, so each date
                            ' conversion belongs to its own layout and cannot be swapped between
                            ' branches.
                            strout.Txsit41EffDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(.Txsit41EffDate)
                            ' Conversions run from top to bottom and the first one that throws
                            ' ends the method. With a bad AuditDate, for example, every later
                            ' field is skipped and no result comes back; the error text holds the
                            ' converter's message and stack trace but does not name the result
                            ' field that was being filled.
                            strout.Txsit41AuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(.Txsit41AuditDate)
                            ' Text fields use HPStrToVBStr in both layouts, so AuditId, Comment
                            ' and the filing status codes convert the same way whichever format is
                            ' chosen.
                            strout.Txsit41AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41AuditId)
                            ' Neither AuditId nor Comment is length-checked here, so whatever
                            ' handling of padding or width the result gets is done by
                            ' HPStrToVBStr, and a cleaning step added on this line would also have
                            ' to be added on the matching line of the other branch.
                            strout.Txsit41Comment = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41Comment)
                            ' Rates are read with the unsigned conversion and a scale of 4; this
                            ' covers SupRate here and every TaxPct entry below. The money amounts
                            ' use the signed conversion and a scale of 2. The other branch passes
                            ' the same 4 and 2 for the same fields.
                            strout.Txsit41SupRate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41SupRate, 4)
                            ' Whallow and FedDedMax use the same signed conversion and scale 2 as
                            ' the bracket amounts further down.
                            strout.Txsit41Whallow = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Whallow, 2)
                            ' Under Option Strict Off, if a converter returns a type other than
                            ' that of the result field, the value is converted implicitly at run
                            ' time, and a failure of that conversion is an exception that also
                            ' reaches the Catch block. Each scalar line reads one raw field and
                            ' writes one result field, so their order changes only which failure
                            ' is met first, never the values of a successful result.
                            strout.Txsit41FedDedMax = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41FedDedMax, 2)
                            ' The thirty bracket fields in the raw record are numbered from 1 and
                            ' the arrays from 0, so field _n lands at index n - 1: _1 at (0), _30
                            ' at (29). The same index in MStat, Over, NotOver, TaxBase and TaxPct
                            ' describes one bracket row. A change to one array's mapping must be
                            ' repeated for the other four and in the other branch, or the rows no
                            ' longer line up.
                            strout.Txsit41MStat(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_1)
                            ' MStat(1) is taken from MStat_2, and the other four parts of bracket
                            ' row 1 come from Over_2, NotOver_2, TaxBase_2 and TaxPct_2 further
                            ' down; the suffix is always the index plus one.
                            strout.Txsit41MStat(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_2)
                            strout.Txsit41MStat(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_3)
                            strout.Txsit41MStat(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_4)
                            strout.Txsit41MStat(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_5)
                            strout.Txsit41MStat(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_6)
                            strout.Txsit41MStat(6) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_7)
                            strout.Txsit41MStat(7) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_8)
                            strout.Txsit41MStat(8) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_9)
                            ' Worked mapping: MStat_10 has suffix 10, so it goes to index 10 - 1 =
                            ' 9, directly after MStat_9 at index 8 and before MStat_11 at index
                            ' 10.
                            strout.Txsit41MStat(9) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_10)
                            strout.Txsit41MStat(10) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_11)
                            strout.Txsit41MStat(11) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_12)
                            strout.Txsit41MStat(12) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_13)
                            strout.Txsit41MStat(13) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_14)
                            strout.Txsit41MStat(14) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_15)
                            strout.Txsit41MStat(15) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_16)
                            strout.Txsit41MStat(16) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_17)
                            strout.Txsit41MStat(17) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_18)
                            strout.Txsit41MStat(18) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_19)
                            strout.Txsit41MStat(19) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_20)
                            strout.Txsit41MStat(20) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_21)
                            strout.Txsit41MStat(21) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_22)
                            strout.Txsit41MStat(22) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_23)
                            strout.Txsit41MStat(23) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_24)
                            strout.Txsit41MStat(24) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_25)
                            strout.Txsit41MStat(25) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_26)
                            strout.Txsit41MStat(26) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_27)
                            strout.Txsit41MStat(27) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_28)
                            strout.Txsit41MStat(28) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_29)
                            ' MStat_30 at index 29 is the last filing status written. No line
                            ' writes index 30 or above, so any elements beyond 29 that the
                            ' constructor provides keep their constructed values in the returned
                            ' result.
                            strout.Txsit41MStat(29) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_30)
                            ' Over and NotOver hold each row's two threshold amounts. Like the
                            ' other money fields, they are read with the signed conversion and
                            ' scale 2.
                            strout.Txsit41Over(0) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_1, 2)
                            ' Each threshold is converted on its own. Nothing in this method
                            ' compares Over(n) with NotOver(n) or checks that the values rise from
                            ' one row to the next, so a raw table stored out of order is returned
                            ' in that same order.
                            strout.Txsit41Over(1) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_2, 2)
                            strout.Txsit41Over(2) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_3, 2)
                            strout.Txsit41Over(3) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_4, 2)
                            strout.Txsit41Over(4) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_5, 2)
                            strout.Txsit41Over(5) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_6, 2)
                            strout.Txsit41Over(6) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_7, 2)
                            strout.Txsit41Over(7) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_8, 2)
                            strout.Txsit41Over(8) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_9, 2)
                            strout.Txsit41Over(9) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_10, 2)
                            strout.Txsit41Over(10) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_11, 2)
                            strout.Txsit41Over(11) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_12, 2)
                            strout.Txsit41Over(12) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_13, 2)
                            strout.Txsit41Over(13) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_14, 2)
                            strout.Txsit41Over(14) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_15, 2)
                            ' Over_16 lands at Over(15), the sixteenth row, by the same 16 - 1 =
                            ' 15 step as every other entry.
                            strout.Txsit41Over(15) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_16, 2)
                            strout.Txsit41Over(16) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_17, 2)
                            strout.Txsit41Over(17) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_18, 2)
                            strout.Txsit41Over(18) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_19, 2)
                            strout.Txsit41Over(19) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_20, 2)
                            strout.Txsit41Over(20) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_21, 2)
                            strout.Txsit41Over(21) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_22, 2)
                            strout.Txsit41Over(22) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_23, 2)
                            strout.Txsit41Over(23) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_24, 2)
                            strout.Txsit41Over(24) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_25, 2)
                            strout.Txsit41Over(25) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_26, 2)
                            strout.Txsit41Over(26) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_27, 2)
                            strout.Txsit41Over(27) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_28, 2)
                            strout.Txsit41Over(28) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_29, 2)
                            ' All thirty Over conversions finish before the first NotOver entry is
                            ' read, so a bad NotOver_1 value fails the call after every Over value
                            ' has already been converted; that work is lost with the local strout,
                            ' and the caller gets only the exception.
                            strout.Txsit41Over(29) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41Over_30, 2)
                            ' Row 0 of the bracket table is MStat(0), Over(0), NotOver(0),
                            ' TaxBase(0) and TaxPct(0), and all five are read from the raw fields
                            ' with suffix _1.
                            strout.Txsit41NotOver(0) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_1, 2)
                            strout.Txsit41NotOver(1) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_2, 2)
                            strout.Txsit41NotOver(2) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_3, 2)
                            strout.Txsit41NotOver(3) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_4, 2)
                            strout.Txsit41NotOver(4) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_5, 2)
                            strout.Txsit41NotOver(5) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_6, 2)
                            strout.Txsit41NotOver(6) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_7, 2)
                            strout.Txsit41NotOver(7) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_8, 2)
                            strout.Txsit41NotOver(8) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_9, 2)
                            strout.Txsit41NotOver(9) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_10, 2)
                            strout.Txsit41NotOver(10) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_11, 2)
                            strout.Txsit41NotOver(11) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_12, 2)
                            strout.Txsit41NotOver(12) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_13, 2)
                            strout.Txsit41NotOver(13) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_14, 2)
                            strout.Txsit41NotOver(14) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_15, 2)
                            ' NotOver_16 goes to NotOver(15), the same index Over_16 filled above,
                            ' so both thresholds of one row come from the same raw suffix.
                            strout.Txsit41NotOver(15) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_16, 2)
                            strout.Txsit41NotOver(16) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_17, 2)
                            strout.Txsit41NotOver(17) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_18, 2)
                            strout.Txsit41NotOver(18) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_19, 2)
                            strout.Txsit41NotOver(19) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_20, 2)
                            strout.Txsit41NotOver(20) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_21, 2)
                            strout.Txsit41NotOver(21) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_22, 2)
                            strout.Txsit41NotOver(22) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_23, 2)
                            strout.Txsit41NotOver(23) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_24, 2)
                            strout.Txsit41NotOver(24) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_25, 2)
                            strout.Txsit41NotOver(25) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_26, 2)
                            strout.Txsit41NotOver(26) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_27, 2)
                            strout.Txsit41NotOver(27) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_28, 2)
                            strout.Txsit41NotOver(28) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_29, 2)
                            ' After NotOver_30 at index 29, both threshold arrays are filled for
                            ' all thirty rows.
                            strout.Txsit41NotOver(29) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41NotOver_30, 2)
                            ' TaxBase holds each row's base tax, read signed with scale 2 like the
                            ' thresholds.
                            strout.Txsit41TaxBase(0) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_1, 2)
                            ' TaxBase shares the signed converter with Over, NotOver, Whallow and
                            ' FedDedMax. In this branch that leaves SupRate and TaxPct as the only
                            ' values read through HPUnsignedNumToVar.
                            strout.Txsit41TaxBase(1) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_2, 2)
                            strout.Txsit41TaxBase(2) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_3, 2)
                            strout.Txsit41TaxBase(3) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_4, 2)
                            strout.Txsit41TaxBase(4) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_5, 2)
                            strout.Txsit41TaxBase(5) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_6, 2)
                            strout.Txsit41TaxBase(6) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_7, 2)
                            strout.Txsit41TaxBase(7) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_8, 2)
                            strout.Txsit41TaxBase(8) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_9, 2)
                            strout.Txsit41TaxBase(9) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_10, 2)
                            strout.Txsit41TaxBase(10) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_11, 2)
                            strout.Txsit41TaxBase(11) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_12, 2)
                            strout.Txsit41TaxBase(12) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_13, 2)
                            strout.Txsit41TaxBase(13) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_14, 2)
                            strout.Txsit41TaxBase(14) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_15, 2)
                            ' TaxBase_16 becomes TaxBase(15), matching Over(15) and NotOver(15) in
                            ' row 15.
                            strout.Txsit41TaxBase(15) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_16, 2)
                            strout.Txsit41TaxBase(16) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_17, 2)
                            strout.Txsit41TaxBase(17) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_18, 2)
                            strout.Txsit41TaxBase(18) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_19, 2)
                            strout.Txsit41TaxBase(19) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_20, 2)
                            strout.Txsit41TaxBase(20) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_21, 2)
                            strout.Txsit41TaxBase(21) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_22, 2)
                            strout.Txsit41TaxBase(22) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_23, 2)
                            strout.Txsit41TaxBase(23) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_24, 2)
                            strout.Txsit41TaxBase(24) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_25, 2)
                            strout.Txsit41TaxBase(25) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_26, 2)
                            strout.Txsit41TaxBase(26) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_27, 2)
                            strout.Txsit41TaxBase(27) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_28, 2)
                            strout.Txsit41TaxBase(28) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_29, 2)
                            ' TaxBase_30 at index 29 completes the fourth of the five bracket
                            ' arrays; at this point only TaxPct is still unfilled for every row.
                            strout.Txsit41TaxBase(29) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Txsit41TaxBase_30, 2)
                            ' TaxPct is the only bracket array read with the unsigned conversion
                            ' and scale 4, the same treatment as SupRate above.
                            strout.Txsit41TaxPct(0) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_1, 4)
                            ' TaxPct(1), from TaxPct_2, is the last of the five values that make
                            ' up row 1, whose filing status MStat(1) was read first.
                            strout.Txsit41TaxPct(1) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_2, 4)
                            strout.Txsit41TaxPct(2) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_3, 4)
                            strout.Txsit41TaxPct(3) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_4, 4)
                            strout.Txsit41TaxPct(4) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_5, 4)
                            strout.Txsit41TaxPct(5) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_6, 4)
                            strout.Txsit41TaxPct(6) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_7, 4)
                            strout.Txsit41TaxPct(7) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_8, 4)
                            strout.Txsit41TaxPct(8) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_9, 4)
                            strout.Txsit41TaxPct(9) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_10, 4)
                            strout.Txsit41TaxPct(10) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_11, 4)
                            strout.Txsit41TaxPct(11) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_12, 4)
                            strout.Txsit41TaxPct(12) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_13, 4)
                            strout.Txsit41TaxPct(13) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_14, 4)
                            strout.Txsit41TaxPct(14) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_15, 4)
                            ' TaxPct_16 fills TaxPct(15), the last part of row 15 to be converted.
                            strout.Txsit41TaxPct(15) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_16, 4)
                            strout.Txsit41TaxPct(16) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_17, 4)
                            strout.Txsit41TaxPct(17) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_18, 4)
                            strout.Txsit41TaxPct(18) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_19, 4)
                            strout.Txsit41TaxPct(19) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_20, 4)
                            strout.Txsit41TaxPct(20) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_21, 4)
                            strout.Txsit41TaxPct(21) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_22, 4)
                            strout.Txsit41TaxPct(22) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_23, 4)
                            strout.Txsit41TaxPct(23) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_24, 4)
                            strout.Txsit41TaxPct(24) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_25, 4)
                            strout.Txsit41TaxPct(25) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_26, 4)
                            strout.Txsit41TaxPct(26) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_27, 4)
                            strout.Txsit41TaxPct(27) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_28, 4)
                            strout.Txsit41TaxPct(28) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_29, 4)
                            ' TaxPct(29) is the last assignment in the QDBI branch. After End
                            ' With, control passes End Select and goes to the Return, so sHPInt is
                            ' neither parsed nor read when this branch runs and keeps whatever
                            ' record it held before.
                            strout.Txsit41TaxPct(29) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Txsit41TaxPct_30, 4)
                        End With
                    ' Once control is here, DataFormatString plays no further part, so every value
                    ' other than QDBI, whether the name of another layout or a typo, leads to
                    ' exactly the same conversions.
                    Case Else
                        ' As in the QDBI branch, the raw record is parsed into sHPInt, which is
                        ' not a local, before any field is converted.
                        sHPInt = sHPInt.FromString(str)
                        ' Each call through this branch replaces sHPInt with a fresh parse of str
                        ' and leaves sQDBIInt untouched, so after a run of mixed calls each of the
                        ' two holds the raw record from the last call that took its own branch.
                        With sHPInt
                            ' This layout reads dates with COMPToVBDate, rates with COMPToVar and
                            ' money with COMP3ToVar, all different from the QDBI branch. A line
                            ' copied from one branch to the other is therefore wrong for its
                            ' layout, even though the target field is the same.
                            strout.Txsit41EffDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(.Txsit41EffDate)
                            ' Both dates share COMPToVBDate here, so a change to how this layout
                            ' stores dates has to be made on this line and the one above together.
                            strout.Txsit41AuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(.Txsit41AuditDate)
                            ' These two text lines match the QDBI branch word for word; they are
                            ' the only scalar lines the two branches share.
                            strout.Txsit41AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41AuditId)
                            strout.Txsit41Comment = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41Comment)
                            ' COMPToVar is called with a single number, 4, while the money
                            ' converter COMP3ToVar below takes two numbers, so moving a rate onto
                            ' COMP3ToVar, or a money field onto COMPToVar, changes the shape of
                            ' the call as well as the converter.
                            strout.Txsit41SupRate = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41SupRate, 4)
                            ' COMP3ToVar takes two numbers per field. Whallow, FedDedMax and
                            ' TaxBase pass 5, while Over and NotOver pass 6. All five pass 2 as
                            ' the last number, the same scale the QDBI branch passes for these
                            ' fields. The first number differs by field, so copying a line from
                            ' one group to the other changes how that field is read.
                            strout.Txsit41Whallow = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Whallow, 5, 2)
                            ' FedDedMax gets the pair (5, 2), the same pair as Whallow on the line
                            ' above and as every TaxBase entry further down.
                            strout.Txsit41FedDedMax = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41FedDedMax, 5, 2)
                            ' Filing status text converts exactly as in the QDBI branch, and _n
                            ' still maps to index n - 1.
                            strout.Txsit41MStat(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_1)
                            ' The indexes in this branch match the QDBI branch one for one, so a
                            ' record read in either layout places each bracket at the same index:
                            ' MStat_2 lands at MStat(1) here as there.
                            strout.Txsit41MStat(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_2)
                            strout.Txsit41MStat(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_3)
                            strout.Txsit41MStat(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_4)
                            strout.Txsit41MStat(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_5)
                            strout.Txsit41MStat(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_6)
                            strout.Txsit41MStat(6) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_7)
                            strout.Txsit41MStat(7) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_8)
                            strout.Txsit41MStat(8) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_9)
                            strout.Txsit41MStat(9) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_10)
                            strout.Txsit41MStat(10) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_11)
                            strout.Txsit41MStat(11) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_12)
                            strout.Txsit41MStat(12) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_13)
                            strout.Txsit41MStat(13) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_14)
                            strout.Txsit41MStat(14) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_15)
                            ' MStat_16 goes to MStat(15), the filing status of row 15.
                            strout.Txsit41MStat(15) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_16)
                            strout.Txsit41MStat(16) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_17)
                            strout.Txsit41MStat(17) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_18)
                            strout.Txsit41MStat(18) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_19)
                            strout.Txsit41MStat(19) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_20)
                            strout.Txsit41MStat(20) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_21)
                            strout.Txsit41MStat(21) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_22)
                            strout.Txsit41MStat(22) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_23)
                            strout.Txsit41MStat(23) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_24)
                            strout.Txsit41MStat(24) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_25)
                            strout.Txsit41MStat(25) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_26)
                            strout.Txsit41MStat(26) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_27)
                            strout.Txsit41MStat(27) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_28)
                            strout.Txsit41MStat(28) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_29)
                            ' This is the last MStat write in this branch; as in the QDBI branch,
                            ' no element above index 29 is touched.
                            strout.Txsit41MStat(29) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Txsit41MStat_30)
                            ' Every Over entry passes 6, not the 5 used for Whallow, FedDedMax and
                            ' TaxBase.
                            strout.Txsit41Over(0) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_1, 6, 2)
                            ' Over(1), from Over_2, passes (6, 2); the pair does not change with
                            ' the row, so the Over lines differ only in their suffix and index.
                            strout.Txsit41Over(1) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_2, 6, 2)
                            strout.Txsit41Over(2) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_3, 6, 2)
                            strout.Txsit41Over(3) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_4, 6, 2)
                            strout.Txsit41Over(4) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_5, 6, 2)
                            strout.Txsit41Over(5) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_6, 6, 2)
                            strout.Txsit41Over(6) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_7, 6, 2)
                            strout.Txsit41Over(7) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_8, 6, 2)
                            strout.Txsit41Over(8) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_9, 6, 2)
                            strout.Txsit41Over(9) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_10, 6, 2)
                            strout.Txsit41Over(10) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_11, 6, 2)
                            strout.Txsit41Over(11) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_12, 6, 2)
                            strout.Txsit41Over(12) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_13, 6, 2)
                            strout.Txsit41Over(13) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_14, 6, 2)
                            strout.Txsit41Over(14) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_15, 6, 2)
                            ' Over_16 fills Over(15) with the same (6, 2) pair as all its
                            ' neighbours.
                            strout.Txsit41Over(15) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_16, 6, 2)
                            strout.Txsit41Over(16) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_17, 6, 2)
                            strout.Txsit41Over(17) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_18, 6, 2)
                            strout.Txsit41Over(18) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_19, 6, 2)
                            strout.Txsit41Over(19) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_20, 6, 2)
                            strout.Txsit41Over(20) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_21, 6, 2)
                            strout.Txsit41Over(21) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_22, 6, 2)
                            strout.Txsit41Over(22) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_23, 6, 2)
                            strout.Txsit41Over(23) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_24, 6, 2)
                            strout.Txsit41Over(24) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_25, 6, 2)
                            strout.Txsit41Over(25) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_26, 6, 2)
                            strout.Txsit41Over(26) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_27, 6, 2)
                            strout.Txsit41Over(27) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_28, 6, 2)
                            strout.Txsit41Over(28) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_29, 6, 2)
                            ' As in the QDBI branch, all thirty Over entries are converted before
                            ' any NotOver entry, so a failure in NotOver comes after all the Over
                            ' work is done and that work is lost.
                            strout.Txsit41Over(29) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41Over_30, 6, 2)
                            ' NotOver passes the same 6 as Over for every entry.
                            strout.Txsit41NotOver(0) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_1, 6, 2)
                            ' NotOver(1), from NotOver_2, pairs with Over(1), from Over_2, as the
                            ' two thresholds of row 1.
                            strout.Txsit41NotOver(1) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_2, 6, 2)
                            strout.Txsit41NotOver(2) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_3, 6, 2)
                            strout.Txsit41NotOver(3) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_4, 6, 2)
                            strout.Txsit41NotOver(4) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_5, 6, 2)
                            strout.Txsit41NotOver(5) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_6, 6, 2)
                            strout.Txsit41NotOver(6) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_7, 6, 2)
                            strout.Txsit41NotOver(7) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_8, 6, 2)
                            strout.Txsit41NotOver(8) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_9, 6, 2)
                            strout.Txsit41NotOver(9) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_10, 6, 2)
                            strout.Txsit41NotOver(10) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_11, 6, 2)
                            strout.Txsit41NotOver(11) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_12, 6, 2)
                            strout.Txsit41NotOver(12) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_13, 6, 2)
                            strout.Txsit41NotOver(13) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_14, 6, 2)
                            strout.Txsit41NotOver(14) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_15, 6, 2)
                            ' NotOver_16 lands at NotOver(15), alongside Over(15) in the same row.
                            strout.Txsit41NotOver(15) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_16, 6, 2)
                            strout.Txsit41NotOver(16) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_17, 6, 2)
                            strout.Txsit41NotOver(17) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_18, 6, 2)
                            strout.Txsit41NotOver(18) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_19, 6, 2)
                            strout.Txsit41NotOver(19) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_20, 6, 2)
                            strout.Txsit41NotOver(20) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_21, 6, 2)
                            strout.Txsit41NotOver(21) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_22, 6, 2)
                            strout.Txsit41NotOver(22) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_23, 6, 2)
                            strout.Txsit41NotOver(23) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_24, 6, 2)
                            strout.Txsit41NotOver(24) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_25, 6, 2)
                            strout.Txsit41NotOver(25) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_26, 6, 2)
                            strout.Txsit41NotOver(26) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_27, 6, 2)
                            strout.Txsit41NotOver(27) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_28, 6, 2)
                            strout.Txsit41NotOver(28) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_29, 6, 2)
                            ' With this line both threshold arrays are filled; the TaxBase lines
                            ' that follow go back to the pair (5, 2).
                            strout.Txsit41NotOver(29) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41NotOver_30, 6, 2)
                            ' TaxBase entries pass 5, like Whallow and FedDedMax, not the 6 used
                            ' for the two threshold arrays.
                            strout.Txsit41TaxBase(0) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_1, 5, 2)
                            ' TaxBase(1), from TaxBase_2, joins row 1 at the same index as its two
                            ' thresholds.
                            strout.Txsit41TaxBase(1) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_2, 5, 2)
                            strout.Txsit41TaxBase(2) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_3, 5, 2)
                            strout.Txsit41TaxBase(3) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_4, 5, 2)
                            strout.Txsit41TaxBase(4) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_5, 5, 2)
                            strout.Txsit41TaxBase(5) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_6, 5, 2)
                            strout.Txsit41TaxBase(6) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_7, 5, 2)
                            strout.Txsit41TaxBase(7) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_8, 5, 2)
                            strout.Txsit41TaxBase(8) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_9, 5, 2)
                            strout.Txsit41TaxBase(9) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_10, 5, 2)
                            strout.Txsit41TaxBase(10) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_11, 5, 2)
                            strout.Txsit41TaxBase(11) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_12, 5, 2)
                            strout.Txsit41TaxBase(12) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_13, 5, 2)
                            strout.Txsit41TaxBase(13) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_14, 5, 2)
                            strout.Txsit41TaxBase(14) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_15, 5, 2)
                            ' TaxBase_16 becomes TaxBase(15) with the pair (5, 2).
                            strout.Txsit41TaxBase(15) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_16, 5, 2)
                            strout.Txsit41TaxBase(16) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_17, 5, 2)
                            strout.Txsit41TaxBase(17) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_18, 5, 2)
                            strout.Txsit41TaxBase(18) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_19, 5, 2)
                            strout.Txsit41TaxBase(19) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_20, 5, 2)
                            strout.Txsit41TaxBase(20) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_21, 5, 2)
                            strout.Txsit41TaxBase(21) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_22, 5, 2)
                            strout.Txsit41TaxBase(22) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_23, 5, 2)
                            strout.Txsit41TaxBase(23) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_24, 5, 2)
                            strout.Txsit41TaxBase(24) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_25, 5, 2)
                            strout.Txsit41TaxBase(25) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_26, 5, 2)
                            strout.Txsit41TaxBase(26) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_27, 5, 2)
                            strout.Txsit41TaxBase(27) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_28, 5, 2)
                            strout.Txsit41TaxBase(28) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_29, 5, 2)
                            ' TaxBase_30 at index 29 completes TaxBase; as in the QDBI branch,
                            ' only TaxPct is left to fill for every row.
                            strout.Txsit41TaxBase(29) = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Txsit41TaxBase_30, 5, 2)
                            ' TaxPct, like SupRate, goes through COMPToVar with scale 4 rather
                            ' than COMP3ToVar.
                            strout.Txsit41TaxPct(0) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_1, 4)
                            ' TaxPct(1), from TaxPct_2, completes row 1 in this layout, converted
                            ' with COMPToVar and scale 4 like every other TaxPct entry.
                            strout.Txsit41TaxPct(1) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_2, 4)
                            strout.Txsit41TaxPct(2) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_3, 4)
                            strout.Txsit41TaxPct(3) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_4, 4)
                            strout.Txsit41TaxPct(4) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_5, 4)
                            strout.Txsit41TaxPct(5) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_6, 4)
                            strout.Txsit41TaxPct(6) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_7, 4)
                            strout.Txsit41TaxPct(7) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_8, 4)
                            strout.Txsit41TaxPct(8) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_9, 4)
                            strout.Txsit41TaxPct(9) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_10, 4)
                            strout.Txsit41TaxPct(10) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_11, 4)
                            strout.Txsit41TaxPct(11) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_12, 4)
                            strout.Txsit41TaxPct(12) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_13, 4)
                            strout.Txsit41TaxPct(13) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_14, 4)
                            strout.Txsit41TaxPct(14) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_15, 4)
                            ' TaxPct_16 fills TaxPct(15), the last part of row 15 to be converted.
                            strout.Txsit41TaxPct(15) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_16, 4)
                            strout.Txsit41TaxPct(16) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_17, 4)
                            strout.Txsit41TaxPct(17) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_18, 4)
                            strout.Txsit41TaxPct(18) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_19, 4)
                            strout.Txsit41TaxPct(19) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_20, 4)
                            strout.Txsit41TaxPct(20) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_21, 4)
                            strout.Txsit41TaxPct(21) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_22, 4)
                            strout.Txsit41TaxPct(22) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_23, 4)
                            strout.Txsit41TaxPct(23) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_24, 4)
                            strout.Txsit41TaxPct(24) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_25, 4)
                            strout.Txsit41TaxPct(25) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_26, 4)
                            strout.Txsit41TaxPct(26) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_27, 4)
                            strout.Txsit41TaxPct(27) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_28, 4)
                            strout.Txsit41TaxPct(28) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_29, 4)
                            ' TaxPct(29) is the final conversion of this branch. After End With,
                            ' End Select and the Return follow directly, so sQDBIInt is never
                            ' parsed or read when this branch runs.
                            strout.Txsit41TaxPct(29) = TELTANORNetBase.QSSHPNET.COMPToVar(.Txsit41TaxPct_30, 4)
                        End With
                End Select
                ' This is reached only after every conversion in the chosen branch has succeeded,
                ' so a partly filled result is never returned. Any failure leaves through the
                ' Catch block instead.
                Return strout
            Catch ex As Exception
                ' Every failure in either branch passes through here: a failed raw parse, a bad
                ' field conversion, or an array index out of range. The message box is modal, so
                ' the exception reaches the caller only after the user closes it.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new exception carries the original message and stack trace only as text and
                ' does not link the original as its inner exception. Callers therefore always
                ' receive ApplicationException, whatever failed, and must catch that type rather
                ' than the original one.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure
#End Region

End Class
