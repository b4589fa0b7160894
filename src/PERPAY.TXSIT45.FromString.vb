Imports System.Runtime.InteropServices
Imports System
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure TXSIT45
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds a new TXSIT45 from one stored record. Only the exact format name QDBI selects the
        ''' QDBI layout; every other name is read as the HP layout. The structure this is called on
        ''' does not receive the converted values; they are in the returned copy only.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.TXSIT45
            ' The Try covers both branches and the format check. Any failure in any field
            ' conversion ends in the same Catch.
            Try
                ' The indexed writes below go up to index 29 in Txsit45MStat, Txsit45Over,
                ' Txsit45NotOver, Txsit45TaxBase and Txsit45TaxPct. Each array must already hold
                ' at least 30 elements when this constructor returns. A shorter array throws here
                ' and ends in the Catch. Fields not set by a branch keep whatever this constructor
                ' gave them.
                Dim rtn As New PERPAY.TXSIT45(Nothing)
                ' Case and surrounding spaces in the format name are ignored, so " qdbi " also
                ' picks the QDBI layout. A blank name, or Nothing, compares as no match under
                ' Visual Basic string rules and falls to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    ' Nothing in this method reads an instance field of the structure it is called
                    ' on. It uses only its two parameters and the Shared fields sQDBIInt and
                    ' sHPInt, so the result for a given str and format name is the same whichever
                    ' TXSIT45 value the call is made on. The whole trimmed name must equal QDBI,
                    ' so names such as QDBI2 or Q DBI fall to Case Else.
                    Case "QDBI"
                        ' The parsed raw record is assigned to sQDBIInt, not to rtn. It stays on
                        ' the structure this method runs on, and rtn carries only the converted
                        ' values. Any failure while parsing str goes straight to the Catch, before
                        ' any field of rtn is set.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' sQDBIInt is declared Shared on TXSIT45, so every read in this branch
                        ' comes from the one value all TXSIT45 values share. A later FromString
                        ' call on any TXSIT45 value replaces it, and two calls running at once
                        ' would write and read the same field. New String copies one raw character
                        ' array into a fresh string, so each converter receives only that field's
                        ' characters.
                        rtn.Txsit45EffDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.Txsit45EffDate))
                        ' Txsit45AuditDate is declared As Date, like Txsit45EffDate. If
                        ' HPUnsignedNumToVBDate returns something other than a Date, Visual Basic
                        ' converts it on assignment, and a value that cannot be converted throws
                        ' and ends in the Catch with rtn discarded.
                        rtn.Txsit45AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.Txsit45AuditDate))
                        ' Text fields use HPStrToVBStr in both branches. The text conversion is
                        ' the same for both layouts; only the numeric and date fields differ.
                        rtn.Txsit45AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45AuditId))
                        ' The assignments in both branches follow the declaration order of
                        ' TXSIT45's data fields, from Txsit45EffDate down to Txsit4505Rfu, so a
                        ' field added to the structure has a matching place in each branch. Tag,
                        ' ExtraData and IsDirty are never assigned here and keep what the
                        ' constructor gave them.
                        rtn.Txsit45Comment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45Comment))
                        ' Each field uses the same trailing number in both branches: 2 for the
                        ' amounts, 4 for the rates, 6 for the base-tax and factor fields. A change
                        ' to one branch needs the matching change in the other, or the two formats
                        ' will give different values for the same field.
                        rtn.Txsit45SupRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45SupRate), 4)
                        ' In the QDBI branch, amounts go through the signed converter, while the
                        ' rate, base-tax and factor fields go through the unsigned one. The HP
                        ' branch keeps the same split with COMP3ToVar for amounts and COMPToVar
                        ' for the others. Follow this split when adding a field.
                        rtn.Txsit45WhSingle = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45WhSingle), 2)
                        ' Txsit45WhSingle and Txsit45WhMarried differ only in the raw field they
                        ' read. Both targets are Double, so swapped source names would still
                        ' compile and run, and single would receive the married value and the
                        ' reverse.
                        rtn.Txsit45WhMarried = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45WhMarried), 2)
                        ' The raw fields are numbered from 1 and the arrays from 0, so field _n
                        ' lands at index n - 1. Example: Txsit45MStat_30 goes to Txsit45MStat(29).
                        ' Keep this shift when adding or moving a slot.
                        rtn.Txsit45MStat(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_1))
                        ' Txsit45MStat is the only text column of the table and goes through the
                        ' same converter as Txsit45AuditId; the other four columns are numeric.
                        ' Index 1 here lines up with index 1 of Txsit45Over, Txsit45NotOver,
                        ' Txsit45TaxBase and Txsit45TaxPct below, all read from fields ending in
                        ' _2.
                        rtn.Txsit45MStat(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_2))
                        rtn.Txsit45MStat(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_3))
                        rtn.Txsit45MStat(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_4))
                        rtn.Txsit45MStat(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_5))
                        rtn.Txsit45MStat(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_6))
                        rtn.Txsit45MStat(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_7))
                        rtn.Txsit45MStat(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_8))
                        rtn.Txsit45MStat(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_9))
                        rtn.Txsit45MStat(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_10))
                        rtn.Txsit45MStat(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_11))
                        rtn.Txsit45MStat(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_12))
                        rtn.Txsit45MStat(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_13))
                        rtn.Txsit45MStat(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_14))
                        rtn.Txsit45MStat(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_15))
                        ' Index 15 reads Txsit45MStat_16. To check a block after hand editing,
                        ' confirm that the index is one less than the field suffix on every line.
                        rtn.Txsit45MStat(15) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_16))
                        rtn.Txsit45MStat(16) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_17))
                        rtn.Txsit45MStat(17) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_18))
                        rtn.Txsit45MStat(18) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_19))
                        rtn.Txsit45MStat(19) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_20))
                        rtn.Txsit45MStat(20) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_21))
                        rtn.Txsit45MStat(21) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_22))
                        rtn.Txsit45MStat(22) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_23))
                        rtn.Txsit45MStat(23) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_24))
                        rtn.Txsit45MStat(24) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_25))
                        rtn.Txsit45MStat(25) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_26))
                        rtn.Txsit45MStat(26) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_27))
                        rtn.Txsit45MStat(27) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_28))
                        rtn.Txsit45MStat(28) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_29))
                        ' Index 29 is the upper bound set by ReDim Txsit45MStat(29) in the
                        ' constructor that created rtn, and the field also carries ArraySize(29)
                        ' on its declaration. A thirty-first raw slot would need both of those
                        ' raised, as well as a new line in each branch; otherwise the write would
                        ' throw IndexOutOfRangeException and end in the Catch.
                        rtn.Txsit45MStat(29) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit45MStat_30))
                        ' Txsit45MStat, Txsit45Over, Txsit45NotOver, Txsit45TaxBase and
                        ' Txsit45TaxPct are filled at the same index from the same numbered field.
                        ' Entry i across the five arrays therefore forms one row of the table.
                        ' Changing the numbering in one block without the others would mix rows.
                        rtn.Txsit45Over(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_1), 2)
                        ' Txsit45Over uses the same signed converter and the same 2 as the two
                        ' withholding fields above. In this branch every table column except
                        ' Txsit45MStat and Txsit45TaxPct is decoded by this one call shape.
                        rtn.Txsit45Over(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_2), 2)
                        rtn.Txsit45Over(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_3), 2)
                        rtn.Txsit45Over(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_4), 2)
                        rtn.Txsit45Over(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_5), 2)
                        rtn.Txsit45Over(5) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_6), 2)
                        rtn.Txsit45Over(6) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_7), 2)
                        rtn.Txsit45Over(7) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_8), 2)
                        rtn.Txsit45Over(8) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_9), 2)
                        rtn.Txsit45Over(9) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_10), 2)
                        rtn.Txsit45Over(10) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_11), 2)
                        rtn.Txsit45Over(11) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_12), 2)
                        rtn.Txsit45Over(12) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_13), 2)
                        rtn.Txsit45Over(13) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_14), 2)
                        ' Txsit45Over_15 fills index 14, the fifteenth element counted from 1. The
                        ' same index in the other four arrays is filled from their own _15 fields.
                        rtn.Txsit45Over(14) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_15), 2)
                        rtn.Txsit45Over(15) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_16), 2)
                        rtn.Txsit45Over(16) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_17), 2)
                        rtn.Txsit45Over(17) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_18), 2)
                        rtn.Txsit45Over(18) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_19), 2)
                        rtn.Txsit45Over(19) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_20), 2)
                        rtn.Txsit45Over(20) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_21), 2)
                        rtn.Txsit45Over(21) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_22), 2)
                        rtn.Txsit45Over(22) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_23), 2)
                        rtn.Txsit45Over(23) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_24), 2)
                        rtn.Txsit45Over(24) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_25), 2)
                        rtn.Txsit45Over(25) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_26), 2)
                        rtn.Txsit45Over(26) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_27), 2)
                        rtn.Txsit45Over(27) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_28), 2)
                        rtn.Txsit45Over(28) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_29), 2)
                        ' Txsit45Over(29) ends this column. If this raw field fails to convert,
                        ' the twenty-nine entries already written to Txsit45Over are lost along
                        ' with rtn, because the Catch never returns it.
                        rtn.Txsit45Over(29) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45Over_30), 2)
                        ' Txsit45NotOver is filled with exactly the call shape used for
                        ' Txsit45Over and differs only in the source field. Both are Double
                        ' arrays, so a source name copied from the Over block by mistake would not
                        ' be caught at compile time. Each line here must read a NotOver_ field.
                        rtn.Txsit45NotOver(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_1), 2)
                        rtn.Txsit45NotOver(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_2), 2)
                        rtn.Txsit45NotOver(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_3), 2)
                        rtn.Txsit45NotOver(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_4), 2)
                        rtn.Txsit45NotOver(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_5), 2)
                        rtn.Txsit45NotOver(5) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_6), 2)
                        rtn.Txsit45NotOver(6) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_7), 2)
                        rtn.Txsit45NotOver(7) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_8), 2)
                        rtn.Txsit45NotOver(8) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_9), 2)
                        rtn.Txsit45NotOver(9) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_10), 2)
                        rtn.Txsit45NotOver(10) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_11), 2)
                        rtn.Txsit45NotOver(11) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_12), 2)
                        rtn.Txsit45NotOver(12) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_13), 2)
                        rtn.Txsit45NotOver(13) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_14), 2)
                        ' Index 14 reads Txsit45NotOver_15. This matches Txsit45Over(14), so the
                        ' two entries at the same index come from the same raw row.
                        rtn.Txsit45NotOver(14) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_15), 2)
                        rtn.Txsit45NotOver(15) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_16), 2)
                        rtn.Txsit45NotOver(16) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_17), 2)
                        rtn.Txsit45NotOver(17) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_18), 2)
                        rtn.Txsit45NotOver(18) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_19), 2)
                        rtn.Txsit45NotOver(19) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_20), 2)
                        rtn.Txsit45NotOver(20) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_21), 2)
                        rtn.Txsit45NotOver(21) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_22), 2)
                        rtn.Txsit45NotOver(22) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_23), 2)
                        rtn.Txsit45NotOver(23) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_24), 2)
                        rtn.Txsit45NotOver(24) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_25), 2)
                        rtn.Txsit45NotOver(25) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_26), 2)
                        rtn.Txsit45NotOver(26) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_27), 2)
                        rtn.Txsit45NotOver(27) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_28), 2)
                        rtn.Txsit45NotOver(28) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_29), 2)
                        ' Txsit45NotOver(29) reads Txsit45NotOver_30 and ends this column.
                        ' Txsit45Over(29) and Txsit45NotOver(29) are then the two values of the
                        ' thirtieth raw row.
                        rtn.Txsit45NotOver(29) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45NotOver_30), 2)
                        ' Txsit45TaxBase is the third column decoded by the signed converter. Its
                        ' target is a Double array declared with ArraySize(29), like the other
                        ' four columns, so all five arrays have the same thirty-element shape.
                        rtn.Txsit45TaxBase(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_1), 2)
                        rtn.Txsit45TaxBase(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_2), 2)
                        rtn.Txsit45TaxBase(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_3), 2)
                        rtn.Txsit45TaxBase(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_4), 2)
                        rtn.Txsit45TaxBase(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_5), 2)
                        rtn.Txsit45TaxBase(5) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_6), 2)
                        rtn.Txsit45TaxBase(6) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_7), 2)
                        rtn.Txsit45TaxBase(7) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_8), 2)
                        rtn.Txsit45TaxBase(8) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_9), 2)
                        rtn.Txsit45TaxBase(9) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_10), 2)
                        rtn.Txsit45TaxBase(10) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_11), 2)
                        rtn.Txsit45TaxBase(11) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_12), 2)
                        rtn.Txsit45TaxBase(12) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_13), 2)
                        rtn.Txsit45TaxBase(13) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_14), 2)
                        ' Index 14 reads Txsit45TaxBase_15 with the same call as the Over and
                        ' NotOver entries at that index, so all three numeric values of one row
                        ' are decoded alike in this branch.
                        rtn.Txsit45TaxBase(14) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_15), 2)
                        rtn.Txsit45TaxBase(15) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_16), 2)
                        rtn.Txsit45TaxBase(16) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_17), 2)
                        rtn.Txsit45TaxBase(17) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_18), 2)
                        rtn.Txsit45TaxBase(18) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_19), 2)
                        rtn.Txsit45TaxBase(19) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_20), 2)
                        rtn.Txsit45TaxBase(20) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_21), 2)
                        rtn.Txsit45TaxBase(21) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_22), 2)
                        rtn.Txsit45TaxBase(22) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_23), 2)
                        rtn.Txsit45TaxBase(23) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_24), 2)
                        rtn.Txsit45TaxBase(24) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_25), 2)
                        rtn.Txsit45TaxBase(25) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_26), 2)
                        rtn.Txsit45TaxBase(26) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_27), 2)
                        rtn.Txsit45TaxBase(27) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_28), 2)
                        rtn.Txsit45TaxBase(28) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_29), 2)
                        ' Txsit45TaxBase(29) closes the last signed column. The rate column after
                        ' it uses a different converter, so a line moved between these two blocks
                        ' could decode its raw field the wrong way without any sign here.
                        rtn.Txsit45TaxBase(29) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit45TaxBase_30), 2)
                        ' All thirty slots are converted every time. Nothing here counts or marks
                        ' how many slots hold real entries, so unused slots come back with
                        ' whatever their raw fields decode to.
                        rtn.Txsit45TaxPct(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_1), 4)
                        ' Despite the HP prefix, HPUnsignedNumToVar and HPUnsignedNumToVBDate are
                        ' called only in this QDBI branch. The HP branch converts the same rate
                        ' and date fields with COMPToVar and COMPToVBDate. A converter's name
                        ' prefix therefore does not say which layout it serves.
                        rtn.Txsit45TaxPct(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_2), 4)
                        rtn.Txsit45TaxPct(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_3), 4)
                        rtn.Txsit45TaxPct(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_4), 4)
                        rtn.Txsit45TaxPct(4) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_5), 4)
                        rtn.Txsit45TaxPct(5) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_6), 4)
                        rtn.Txsit45TaxPct(6) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_7), 4)
                        rtn.Txsit45TaxPct(7) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_8), 4)
                        rtn.Txsit45TaxPct(8) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_9), 4)
                        rtn.Txsit45TaxPct(9) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_10), 4)
                        rtn.Txsit45TaxPct(10) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_11), 4)
                        rtn.Txsit45TaxPct(11) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_12), 4)
                        rtn.Txsit45TaxPct(12) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_13), 4)
                        rtn.Txsit45TaxPct(13) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_14), 4)
                        ' Index 14 reads Txsit45TaxPct_15 with 4. Every line of this block passes
                        ' that same value, and a single line with a different value would decode
                        ' one row differently from the rest.
                        rtn.Txsit45TaxPct(14) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_15), 4)
                        rtn.Txsit45TaxPct(15) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_16), 4)
                        rtn.Txsit45TaxPct(16) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_17), 4)
                        rtn.Txsit45TaxPct(17) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_18), 4)
                        rtn.Txsit45TaxPct(18) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_19), 4)
                        rtn.Txsit45TaxPct(19) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_20), 4)
                        rtn.Txsit45TaxPct(20) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_21), 4)
                        rtn.Txsit45TaxPct(21) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_22), 4)
                        rtn.Txsit45TaxPct(22) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_23), 4)
                        rtn.Txsit45TaxPct(23) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_24), 4)
                        rtn.Txsit45TaxPct(24) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_25), 4)
                        rtn.Txsit45TaxPct(25) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_26), 4)
                        rtn.Txsit45TaxPct(26) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_27), 4)
                        rtn.Txsit45TaxPct(27) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_28), 4)
                        rtn.Txsit45TaxPct(28) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_29), 4)
                        ' Txsit45TaxPct(29) reads Txsit45TaxPct_30 with 4, the same converter and
                        ' argument as Txsit45SupRate. These two are the only Double fields in this
                        ' branch filled by HPUnsignedNumToVar.
                        rtn.Txsit45TaxPct(29) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit45TaxPct_30), 4)
                        ' Txsit4505SegValid is copied as text only. The Txsit4505 fields after it
                        ' are converted whatever it holds, and nothing here checks it.
                        rtn.Txsit4505SegValid = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit4505SegValid))
                        ' The single and married Txsit4505 amounts are converted as separate pairs
                        ' in the same order in both branches: withholding, withholding base, then
                        ' credit wage base.
                        rtn.Txsit4505SWh = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit4505SWh), 2)
                        ' Txsit4505MWh is the married half of the first pair. In all three pairs
                        ' each single field is followed by its married field, so the S and M lines
                        ' alternate and a missing partner stands out.
                        rtn.Txsit4505MWh = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit4505MWh), 2)
                        ' Txsit4505SWhBase opens the second pair. Like the first, it uses the
                        ' signed converter with 2, the same call as Txsit45WhSingle and
                        ' Txsit45WhMarried.
                        rtn.Txsit4505SWhBase = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit4505SWhBase), 2)
                        ' Txsit4505MWhBase completes the second pair and reads its own raw field.
                        ' Nothing here relates it to Txsit4505MWh.
                        rtn.Txsit4505MWhBase = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit4505MWhBase), 2)
                        ' Txsit4505SCrWageBase starts the third and last amount pair. Nothing in
                        ' this method compares it with Txsit4505SWhBase or any other field; each
                        ' value is stored as decoded.
                        rtn.Txsit4505SCrWageBase = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit4505SCrWageBase), 2)
                        ' Txsit4505MCrWageBase is the last Double assigned in this branch. The
                        ' four fields after it are declared As Object.
                        rtn.Txsit4505MCrWageBase = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit4505MCrWageBase), 2)
                        ' Txsit4505SBaseTax, Txsit4505MBaseTax and the two credit factors use 6
                        ' here and in the HP branch. They are the only fields with that value.
                        rtn.Txsit4505SBaseTax = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit4505SBaseTax), 6)
                        ' Txsit4505MBaseTax, like Txsit4505SBaseTax and the two credit factors, is
                        ' declared As Object, so it stores the converter's return value with
                        ' whatever runtime type it has. Txsit45SupRate and Txsit45TaxPct, filled
                        ' by the same converter, are converted to Double on assignment. Code that
                        ' reads these four fields gets an Object and must convert it itself.
                        rtn.Txsit4505MBaseTax = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit4505MBaseTax), 6)
                        ' Txsit4505SCrFactor is converted after both base-tax fields. Single comes
                        ' before married in each pair, the same order the HP branch uses.
                        rtn.Txsit4505SCrFactor = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit4505SCrFactor), 6)
                        ' Txsit4505MCrFactor is the last numeric field of this branch. After it
                        ' only the Txsit4505Rfu text remains, and a failure there still discards
                        ' every value already set on rtn.
                        rtn.Txsit4505MCrFactor = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit4505MCrFactor), 6)
                        ' Txsit4505Rfu is copied as text like the other string fields.
                        rtn.Txsit4505Rfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit4505Rfu))
                    ' Case Else has no check of its own. Any str, including one laid out for QDBI
                    ' but sent with another format name, is parsed into sHPInt. Only one branch
                    ' runs per call, so at most one of sQDBIInt and sHPInt is replaced by a call.
                    Case Else
                        ' The raw HP record is kept in sHPInt, not in rtn, in the same way as
                        ' sQDBIInt in the other branch. This branch also handles every format name
                        ' other than QDBI, so a record in some third layout is decoded here as if
                        ' it were HP.
                        sHPInt = sHPInt.FromString(str)
                        ' HP dates are decoded with COMPToVBDate, while QDBI dates use
                        ' HPUnsignedNumToVBDate. The two date converters are not interchangeable
                        ' between branches.
                        rtn.Txsit45EffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.Txsit45EffDate))
                        ' Both HP date fields come from COMPToVBDate. As in the QDBI branch, the
                        ' result lands in a Date field, so callers receive Date values whichever
                        ' layout the record used, and rtn has no field that records which branch
                        ' filled it.
                        rtn.Txsit45AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.Txsit45AuditDate))
                        ' sHPInt is also a Shared field of TXSIT45. The raw record read here is
                        ' the one stored by the parse just above, and it stays in sHPInt after the
                        ' method returns until the next HP-layout call replaces it.
                        rtn.Txsit45AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45AuditId))
                        ' Txsit45Comment is read through HPStrToVBStr exactly as in the QDBI
                        ' branch; only the source structure differs. A change to that converter
                        ' therefore alters text from both layouts at once.
                        rtn.Txsit45Comment = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45Comment))
                        ' Txsit45SupRate uses 4 here, matching the unsigned QDBI conversion of the
                        ' same field.
                        rtn.Txsit45SupRate = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45SupRate), 4)
                        ' Txsit45WhSingle and Txsit45WhMarried both pass 5, 2, the same pair as
                        ' Txsit45TaxBase and the Txsit4505 amounts.
                        rtn.Txsit45WhSingle = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45WhSingle), 5, 2)
                        ' COMP3ToVar takes three arguments here, where QDBISignedNumToVar takes
                        ' two. The middle 5 exists only for HP records, and the last value 2 is
                        ' the number both branches share for these fields.
                        rtn.Txsit45WhMarried = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45WhMarried), 5, 2)
                        ' Field _n goes to index n - 1 here as well, and each block fills all
                        ' thirty entries.
                        rtn.Txsit45MStat(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_1))
                        ' Txsit45MStat(1) reads Txsit45MStat_2 from sHPInt. The two branches fill
                        ' the text column with identical calls apart from the source structure.
                        rtn.Txsit45MStat(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_2))
                        rtn.Txsit45MStat(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_3))
                        rtn.Txsit45MStat(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_4))
                        rtn.Txsit45MStat(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_5))
                        rtn.Txsit45MStat(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_6))
                        rtn.Txsit45MStat(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_7))
                        rtn.Txsit45MStat(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_8))
                        rtn.Txsit45MStat(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_9))
                        rtn.Txsit45MStat(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_10))
                        rtn.Txsit45MStat(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_11))
                        rtn.Txsit45MStat(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_12))
                        rtn.Txsit45MStat(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_13))
                        rtn.Txsit45MStat(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_14))
                        rtn.Txsit45MStat(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_15))
                        ' Index 15 reads Txsit45MStat_16 here as in the QDBI branch. Only the
                        ' source structure differs, so the two branches must keep the same suffix
                        ' at every index.
                        rtn.Txsit45MStat(15) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_16))
                        rtn.Txsit45MStat(16) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_17))
                        rtn.Txsit45MStat(17) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_18))
                        rtn.Txsit45MStat(18) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_19))
                        rtn.Txsit45MStat(19) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_20))
                        rtn.Txsit45MStat(20) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_21))
                        rtn.Txsit45MStat(21) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_22))
                        rtn.Txsit45MStat(22) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_23))
                        rtn.Txsit45MStat(23) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_24))
                        rtn.Txsit45MStat(24) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_25))
                        rtn.Txsit45MStat(25) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_26))
                        rtn.Txsit45MStat(26) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_27))
                        rtn.Txsit45MStat(27) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_28))
                        rtn.Txsit45MStat(28) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_29))
                        ' This last write to Txsit45MStat uses index 29, as in the QDBI branch.
                        ' Both branches depend on the thirty-element arrays created by the
                        ' constructor call at the top of the method.
                        rtn.Txsit45MStat(29) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit45MStat_30))
                        ' Txsit45Over and Txsit45NotOver pass 6 as the middle argument to
                        ' COMP3ToVar, while Txsit45TaxBase and the other amounts pass 5. The QDBI
                        ' branch has no such argument, so a change to this number affects only HP
                        ' records.
                        rtn.Txsit45Over(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_1), 6, 2)
                        ' Txsit45Over(1) pairs with Txsit45NotOver(1) further down. Both pass 6,
                        ' so within one row these two values are decoded alike, while
                        ' Txsit45TaxBase(1) of the same row passes 5.
                        rtn.Txsit45Over(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_2), 6, 2)
                        rtn.Txsit45Over(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_3), 6, 2)
                        rtn.Txsit45Over(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_4), 6, 2)
                        rtn.Txsit45Over(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_5), 6, 2)
                        rtn.Txsit45Over(5) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_6), 6, 2)
                        rtn.Txsit45Over(6) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_7), 6, 2)
                        rtn.Txsit45Over(7) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_8), 6, 2)
                        rtn.Txsit45Over(8) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_9), 6, 2)
                        rtn.Txsit45Over(9) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_10), 6, 2)
                        rtn.Txsit45Over(10) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_11), 6, 2)
                        rtn.Txsit45Over(11) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_12), 6, 2)
                        rtn.Txsit45Over(12) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_13), 6, 2)
                        rtn.Txsit45Over(13) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_14), 6, 2)
                        ' Txsit45Over_15 goes to index 14 with 6, 2, the same call as every other
                        ' line of this block.
                        rtn.Txsit45Over(14) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_15), 6, 2)
                        rtn.Txsit45Over(15) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_16), 6, 2)
                        rtn.Txsit45Over(16) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_17), 6, 2)
                        rtn.Txsit45Over(17) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_18), 6, 2)
                        rtn.Txsit45Over(18) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_19), 6, 2)
                        rtn.Txsit45Over(19) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_20), 6, 2)
                        rtn.Txsit45Over(20) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_21), 6, 2)
                        rtn.Txsit45Over(21) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_22), 6, 2)
                        rtn.Txsit45Over(22) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_23), 6, 2)
                        rtn.Txsit45Over(23) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_24), 6, 2)
                        rtn.Txsit45Over(24) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_25), 6, 2)
                        rtn.Txsit45Over(25) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_26), 6, 2)
                        rtn.Txsit45Over(26) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_27), 6, 2)
                        rtn.Txsit45Over(27) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_28), 6, 2)
                        rtn.Txsit45Over(28) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_29), 6, 2)
                        ' Txsit45Over(29) ends the column. All thirty lines here pass 6, 2, and a
                        ' single line with a different middle value would decode that row
                        ' differently from the rest without anything here flagging it.
                        rtn.Txsit45Over(29) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45Over_30), 6, 2)
                        ' Txsit45NotOver repeats Txsit45Over's call shape in this branch too, so
                        ' the two columns match in type and arguments and only the raw field name
                        ' tells them apart.
                        rtn.Txsit45NotOver(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_1), 6, 2)
                        rtn.Txsit45NotOver(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_2), 6, 2)
                        rtn.Txsit45NotOver(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_3), 6, 2)
                        rtn.Txsit45NotOver(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_4), 6, 2)
                        rtn.Txsit45NotOver(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_5), 6, 2)
                        rtn.Txsit45NotOver(5) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_6), 6, 2)
                        rtn.Txsit45NotOver(6) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_7), 6, 2)
                        rtn.Txsit45NotOver(7) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_8), 6, 2)
                        rtn.Txsit45NotOver(8) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_9), 6, 2)
                        rtn.Txsit45NotOver(9) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_10), 6, 2)
                        rtn.Txsit45NotOver(10) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_11), 6, 2)
                        rtn.Txsit45NotOver(11) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_12), 6, 2)
                        rtn.Txsit45NotOver(12) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_13), 6, 2)
                        rtn.Txsit45NotOver(13) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_14), 6, 2)
                        ' Index 14 reads Txsit45NotOver_15, matching Txsit45Over(14) above. This
                        ' keeps the two columns on the same raw row in this layout as well.
                        rtn.Txsit45NotOver(14) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_15), 6, 2)
                        rtn.Txsit45NotOver(15) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_16), 6, 2)
                        rtn.Txsit45NotOver(16) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_17), 6, 2)
                        rtn.Txsit45NotOver(17) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_18), 6, 2)
                        rtn.Txsit45NotOver(18) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_19), 6, 2)
                        rtn.Txsit45NotOver(19) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_20), 6, 2)
                        rtn.Txsit45NotOver(20) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_21), 6, 2)
                        rtn.Txsit45NotOver(21) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_22), 6, 2)
                        rtn.Txsit45NotOver(22) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_23), 6, 2)
                        rtn.Txsit45NotOver(23) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_24), 6, 2)
                        rtn.Txsit45NotOver(24) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_25), 6, 2)
                        rtn.Txsit45NotOver(25) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_26), 6, 2)
                        rtn.Txsit45NotOver(26) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_27), 6, 2)
                        rtn.Txsit45NotOver(27) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_28), 6, 2)
                        rtn.Txsit45NotOver(28) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_29), 6, 2)
                        ' Txsit45NotOver(29) reads Txsit45NotOver_30. It is the last of the sixty
                        ' COMP3ToVar calls in this branch that pass 6.
                        rtn.Txsit45NotOver(29) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45NotOver_30), 6, 2)
                        ' Txsit45TaxBase uses 5 as the middle argument, unlike Txsit45Over and
                        ' Txsit45NotOver just above.
                        rtn.Txsit45TaxBase(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_1), 5, 2)
                        ' Txsit45TaxBase(1) is decoded with 5, 2, like the withholding fields and
                        ' the Txsit4505 amounts, and not with 6, 2 like the two columns before it.
                        rtn.Txsit45TaxBase(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_2), 5, 2)
                        rtn.Txsit45TaxBase(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_3), 5, 2)
                        rtn.Txsit45TaxBase(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_4), 5, 2)
                        rtn.Txsit45TaxBase(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_5), 5, 2)
                        rtn.Txsit45TaxBase(5) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_6), 5, 2)
                        rtn.Txsit45TaxBase(6) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_7), 5, 2)
                        rtn.Txsit45TaxBase(7) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_8), 5, 2)
                        rtn.Txsit45TaxBase(8) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_9), 5, 2)
                        rtn.Txsit45TaxBase(9) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_10), 5, 2)
                        rtn.Txsit45TaxBase(10) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_11), 5, 2)
                        rtn.Txsit45TaxBase(11) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_12), 5, 2)
                        rtn.Txsit45TaxBase(12) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_13), 5, 2)
                        rtn.Txsit45TaxBase(13) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_14), 5, 2)
                        rtn.Txsit45TaxBase(14) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_15), 5, 2)
                        ' Index 14 reads Txsit45TaxBase_15 with 5, 2, so one row mixes a middle
                        ' value of 6 for its first two numeric columns with 5 for this one.
                        rtn.Txsit45TaxBase(15) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_16), 5, 2)
                        rtn.Txsit45TaxBase(16) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_17), 5, 2)
                        rtn.Txsit45TaxBase(17) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_18), 5, 2)
                        rtn.Txsit45TaxBase(18) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_19), 5, 2)
                        rtn.Txsit45TaxBase(19) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_20), 5, 2)
                        rtn.Txsit45TaxBase(20) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_21), 5, 2)
                        rtn.Txsit45TaxBase(21) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_22), 5, 2)
                        rtn.Txsit45TaxBase(22) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_23), 5, 2)
                        rtn.Txsit45TaxBase(23) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_24), 5, 2)
                        rtn.Txsit45TaxBase(24) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_25), 5, 2)
                        rtn.Txsit45TaxBase(25) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_26), 5, 2)
                        rtn.Txsit45TaxBase(26) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_27), 5, 2)
                        rtn.Txsit45TaxBase(27) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_28), 5, 2)
                        rtn.Txsit45TaxBase(28) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_29), 5, 2)
                        ' Txsit45TaxBase(29) is the last COMP3ToVar call of the table. The rate
                        ' column below switches to COMPToVar.
                        rtn.Txsit45TaxBase(29) = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit45TaxBase_30), 5, 2)
                        ' Rates are converted with 4, the same as Txsit45TaxPct in the QDBI
                        ' branch.
                        rtn.Txsit45TaxPct(0) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_1), 4)
                        ' COMPToVar takes two arguments, as HPUnsignedNumToVar does in the QDBI
                        ' branch, and both pass 4 for the rate column and Txsit45SupRate.
                        rtn.Txsit45TaxPct(1) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_2), 4)
                        rtn.Txsit45TaxPct(2) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_3), 4)
                        rtn.Txsit45TaxPct(3) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_4), 4)
                        rtn.Txsit45TaxPct(4) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_5), 4)
                        rtn.Txsit45TaxPct(5) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_6), 4)
                        rtn.Txsit45TaxPct(6) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_7), 4)
                        rtn.Txsit45TaxPct(7) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_8), 4)
                        rtn.Txsit45TaxPct(8) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_9), 4)
                        rtn.Txsit45TaxPct(9) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_10), 4)
                        rtn.Txsit45TaxPct(10) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_11), 4)
                        rtn.Txsit45TaxPct(11) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_12), 4)
                        rtn.Txsit45TaxPct(12) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_13), 4)
                        rtn.Txsit45TaxPct(13) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_14), 4)
                        rtn.Txsit45TaxPct(14) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_15), 4)
                        ' Index 15 reads Txsit45TaxPct_16 with COMPToVar and 4, the same call on
                        ' every line of this block.
                        rtn.Txsit45TaxPct(15) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_16), 4)
                        rtn.Txsit45TaxPct(16) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_17), 4)
                        rtn.Txsit45TaxPct(17) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_18), 4)
                        rtn.Txsit45TaxPct(18) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_19), 4)
                        rtn.Txsit45TaxPct(19) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_20), 4)
                        rtn.Txsit45TaxPct(20) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_21), 4)
                        rtn.Txsit45TaxPct(21) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_22), 4)
                        rtn.Txsit45TaxPct(22) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_23), 4)
                        rtn.Txsit45TaxPct(23) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_24), 4)
                        rtn.Txsit45TaxPct(24) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_25), 4)
                        rtn.Txsit45TaxPct(25) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_26), 4)
                        rtn.Txsit45TaxPct(26) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_27), 4)
                        rtn.Txsit45TaxPct(27) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_28), 4)
                        rtn.Txsit45TaxPct(28) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_29), 4)
                        ' Txsit45TaxPct(29) completes the table. From here on, all five arrays of
                        ' rtn hold a converted value in every slot.
                        rtn.Txsit45TaxPct(29) = QSSHPNET.COMPToVar(New String(sHPInt.Txsit45TaxPct_30), 4)
                        ' Txsit4505SegValid is copied as text only here too. The Txsit4505 fields
                        ' below are converted regardless of its value.
                        rtn.Txsit4505SegValid = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit4505SegValid))
                        ' These fields follow the same order and converters as the QDBI branch's
                        ' Txsit4505 block, with COMP3ToVar for amounts and COMPToVar for base tax
                        ' and factors.
                        rtn.Txsit4505SWh = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit4505SWh), 5, 2)
                        ' Txsit4505MWh follows Txsit4505SWh as in the QDBI branch. Single comes
                        ' before married in every pair of this block.
                        rtn.Txsit4505MWh = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit4505MWh), 5, 2)
                        ' Txsit4505SWhBase starts the second pair with 5, 2, the same arguments as
                        ' the first pair.
                        rtn.Txsit4505SWhBase = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit4505SWhBase), 5, 2)
                        ' Txsit4505MWhBase reads its own raw field and is not checked against
                        ' Txsit4505MWh.
                        rtn.Txsit4505MWhBase = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit4505MWhBase), 5, 2)
                        ' Txsit4505SCrWageBase starts the last amount pair, again with 5, 2.
                        rtn.Txsit4505SCrWageBase = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit4505SCrWageBase), 5, 2)
                        ' Txsit4505MCrWageBase is the last Double assigned in this branch; the
                        ' next four targets are declared As Object.
                        rtn.Txsit4505MCrWageBase = QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit4505MCrWageBase), 5, 2)
                        ' The value 6 matches the QDBI branch for the base-tax and credit-factor
                        ' fields.
                        rtn.Txsit4505SBaseTax = QSSHPNET.COMPToVar(New String(sHPInt.Txsit4505SBaseTax), 6)
                        ' The four Object fields receive COMPToVar's result as it is returned. If
                        ' COMPToVar and HPUnsignedNumToVar return different types, HP and QDBI
                        ' records leave different runtime types in these fields while the Double
                        ' fields look the same.
                        rtn.Txsit4505MBaseTax = QSSHPNET.COMPToVar(New String(sHPInt.Txsit4505MBaseTax), 6)
                        ' Txsit4505SCrFactor uses 6, like both base-tax fields and its married
                        ' partner, and is read after the base-tax pair as in the QDBI branch.
                        rtn.Txsit4505SCrFactor = QSSHPNET.COMPToVar(New String(sHPInt.Txsit4505SCrFactor), 6)
                        ' Txsit4505MCrFactor is the last numeric conversion of either branch.
                        ' After the Rfu text, Return rtn hands back a new TXSIT45 whose Tag and
                        ' ExtraData are fresh objects from the constructor, not shared with the
                        ' structure the call was made on.
                        rtn.Txsit4505MCrFactor = QSSHPNET.COMPToVar(New String(sHPInt.Txsit4505MCrFactor), 6)
                        ' Txsit4505Rfu is the last field read in both branches.
                        rtn.Txsit4505Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit4505Rfu))
                End Select
                ' This is reached only after every field has converted. A failure in any one field
                ' means the caller gets no partial record.
                Return rtn
            Catch ex As Exception
                ' The message box must be dismissed before the exception below is thrown, so the
                ' caller waits on it.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' Callers see ApplicationException for every failure, whatever the original
                ' exception type. The original exception is not set as InnerException; its message
                ' and stack trace travel only as text inside this message.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

    End Structure

End Class
