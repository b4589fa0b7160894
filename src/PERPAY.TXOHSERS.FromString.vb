' Builds a TXOHSERS value from one record string, picking one of two layouts by a format name, and
' routes the reverse direction to AsString. FromString parses the text into one of two shared
' intermediate structures. It then copies each raw field through a layout-specific converter into
' a fresh TXOHSERS: two dates, an audit id, a comment, one rate, and five parallel sets of twelve
' entries. The IMasterfileRetriever members wrap both directions, so code that only holds the
' interface can convert records without knowing this type. Any failure is shown in a message box
' and rethrown as ApplicationException.
Option Strict Off
Option Explicit On
Imports System.Math
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY

    Partial Public Structure TXOHSERS
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Instance method that never reads Me. Its result is always a freshly built value, so
        ''' callers must use the return value because the structure it is called on is left
        ''' unchanged. The one side effect is on the shared parse field of whichever layout is
        ''' chosen. That field holds the last record parsed, across all instances, until the next
        ''' call replaces it.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXOHSERS
            Try
                ' The arrays filled below are indexed 0 through 11, so this constructor must give
                ' each of them at least twelve slots. With fewer slots, the first out-of-range
                ' index raises an exception that ends in the Catch block.
                Dim ret As New TXOHSERS(Nothing)

                ' The format name is trimmed and upper-cased before matching, so " qdbi " and
                ' "QDBI" both take the first branch. Any other text, including an empty string,
                ' falls to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The raw text is parsed into the shared sQDBIInt field, reached through
                        ' the type name rather than the instance. Every read in this branch comes
                        ' from that field, so the parse must happen first. Each later line
                        ' converts one member of it.
                        TXOHSERS.sQDBIInt = TXOHSERS.sQDBIInt.FromString(str)
                        ' Both dates in this layout go through QDBINumToVBDate. The raw member is
                        ' first forced to String with CType, which Option Strict Off allows
                        ' whatever the member's declared type.
                        ret.TxohsersEffDate = QDBINumToVBDate(CType(TXOHSERS.sQDBIInt.TxohsersEffDate, String))
                        ret.TxohsersAuditDate = QDBINumToVBDate(CType(TXOHSERS.sQDBIInt.TxohsersAuditDate, String))
                        ' Text fields in this layout go through QDBIChStrToVBStr. The audit id,
                        ' the comment and all 36 entries of the Ac, Ts and Ic arrays use this same
                        ' converter.
                        ret.TxohsersAuditId = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersAuditId, String))
                        ret.TxohsersComment = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersComment, String))
                        ' Every rate in this branch goes through QDBINumToVar with
                        ' NOTHING_RATE_VALUE as the second argument. That covers this single rate
                        ' and the 24 entries of EmpeRate and EmprRate, so all 25 rate values are
                        ' converted the same way.
                        ret.TxohsersErRate = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersErRate, String), NOTHING_RATE_VALUE)

                        ' The intermediate record holds each repeated item as twelve separately
                        ' named members numbered 1 to 12. They land in zero-based array slots, so
                        ' member N goes to index N-1. For example, TxohsersAc_5 fills
                        ' TxohsersAc(4) and TxohsersAc_12 fills TxohsersAc(11).
                        ret.TxohsersAc(0) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersAc_1, String))
                        ret.TxohsersAc(1) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersAc_2, String))
                        ret.TxohsersAc(2) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersAc_3, String))
                        ret.TxohsersAc(3) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersAc_4, String))
                        ret.TxohsersAc(4) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersAc_5, String))
                        ret.TxohsersAc(5) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersAc_6, String))
                        ret.TxohsersAc(6) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersAc_7, String))
                        ret.TxohsersAc(7) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersAc_8, String))
                        ret.TxohsersAc(8) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersAc_9, String))
                        ret.TxohsersAc(9) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersAc_10, String))
                        ret.TxohsersAc(10) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersAc_11, String))
                        ret.TxohsersAc(11) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersAc_12, String))
                        ' Same one-to-one mapping for Ts: TxohsersTs_1 through TxohsersTs_12 fill
                        ' indices 0 through 11 in order.
                        ret.TxohsersTs(0) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersTs_1, String))
                        ret.TxohsersTs(1) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersTs_2, String))
                        ret.TxohsersTs(2) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersTs_3, String))
                        ret.TxohsersTs(3) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersTs_4, String))
                        ret.TxohsersTs(4) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersTs_5, String))
                        ret.TxohsersTs(5) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersTs_6, String))
                        ret.TxohsersTs(6) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersTs_7, String))
                        ret.TxohsersTs(7) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersTs_8, String))
                        ret.TxohsersTs(8) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersTs_9, String))
                        ret.TxohsersTs(9) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersTs_10, String))
                        ret.TxohsersTs(10) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersTs_11, String))
                        ret.TxohsersTs(11) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersTs_12, String))
                        ' Same mapping for Ic. Index K always pairs with the same position K in Ac
                        ' and Ts, so the three arrays stay aligned slot for slot.
                        ret.TxohsersIc(0) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersIc_1, String))
                        ret.TxohsersIc(1) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersIc_2, String))
                        ret.TxohsersIc(2) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersIc_3, String))
                        ret.TxohsersIc(3) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersIc_4, String))
                        ret.TxohsersIc(4) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersIc_5, String))
                        ret.TxohsersIc(5) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersIc_6, String))
                        ret.TxohsersIc(6) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersIc_7, String))
                        ret.TxohsersIc(7) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersIc_8, String))
                        ret.TxohsersIc(8) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersIc_9, String))
                        ret.TxohsersIc(9) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersIc_10, String))
                        ret.TxohsersIc(10) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersIc_11, String))
                        ret.TxohsersIc(11) = QDBIChStrToVBStr(CType(TXOHSERS.sQDBIInt.TxohsersIc_12, String))
                        ' EmpeRate follows the same member N to index N-1 rule, but it uses the
                        ' rate converter rather than the text converter.
                        ret.TxohsersEmpeRate(0) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmpeRate_1, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(1) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmpeRate_2, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(2) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmpeRate_3, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(3) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmpeRate_4, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(4) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmpeRate_5, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(5) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmpeRate_6, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(6) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmpeRate_7, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(7) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmpeRate_8, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(8) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmpeRate_9, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(9) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmpeRate_10, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(10) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmpeRate_11, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(11) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmpeRate_12, String), NOTHING_RATE_VALUE)
                        ' EmprRate completes the fifth twelve-slot array, again through the rate
                        ' converter with NOTHING_RATE_VALUE.
                        ret.TxohsersEmprRate(0) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmprRate_1, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(1) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmprRate_2, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(2) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmprRate_3, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(3) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmprRate_4, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(4) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmprRate_5, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(5) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmprRate_6, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(6) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmprRate_7, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(7) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmprRate_8, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(8) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmprRate_9, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(9) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmprRate_10, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(10) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmprRate_11, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(11) = QDBINumToVar(CType(TXOHSERS.sQDBIInt.TxohsersEmprRate_12, String), NOTHING_RATE_VALUE)

                    ' Default branch for every format name other than QDBI. It fills exactly the
                    ' same fields of ret as the QDBI branch, so callers get the same shape of
                    ' result whichever layout was parsed.
                    Case Else
                        ' Parses into the second shared field, sHPInt, which this branch reads
                        ' from. The QDBI field is left as it was, so each shared field keeps the
                        ' last record parsed in its own layout.
                        TXOHSERS.sHPInt = TXOHSERS.sHPInt.FromString(str)
                        ' Dates in this layout go through COMPToVBDate instead of QDBINumToVBDate.
                        ' The source and target fields are the same as in the QDBI branch.
                        ret.TxohsersEffDate = COMPToVBDate(CType(TXOHSERS.sHPInt.TxohsersEffDate, String))
                        ret.TxohsersAuditDate = COMPToVBDate(CType(TXOHSERS.sHPInt.TxohsersAuditDate, String))
                        ' Text fields in this layout use HPStrToVBStr, applied to the audit id,
                        ' the comment and all 36 Ac, Ts and Ic entries.
                        ret.TxohsersAuditId = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersAuditId, String))
                        ret.TxohsersComment = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersComment, String))
                        ' All 25 rate values in this branch go through COMPToVar. The second
                        ' argument is the same NOTHING_RATE_VALUE that the QDBI branch passes.
                        ret.TxohsersErRate = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersErRate, String), NOTHING_RATE_VALUE)
                        ' Same member N to index N-1 mapping as the QDBI branch. For example,
                        ' TxohsersAc_1 fills TxohsersAc(0).
                        ret.TxohsersAc(0) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersAc_1, String))
                        ret.TxohsersAc(1) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersAc_2, String))
                        ret.TxohsersAc(2) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersAc_3, String))
                        ret.TxohsersAc(3) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersAc_4, String))
                        ret.TxohsersAc(4) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersAc_5, String))
                        ret.TxohsersAc(5) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersAc_6, String))
                        ret.TxohsersAc(6) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersAc_7, String))
                        ret.TxohsersAc(7) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersAc_8, String))
                        ret.TxohsersAc(8) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersAc_9, String))
                        ret.TxohsersAc(9) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersAc_10, String))
                        ret.TxohsersAc(10) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersAc_11, String))
                        ret.TxohsersAc(11) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersAc_12, String))
                        ' Ts entries 1 to 12 fill TxohsersTs(0) through TxohsersTs(11), keeping
                        ' them aligned with Ac by index.
                        ret.TxohsersTs(0) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersTs_1, String))
                        ret.TxohsersTs(1) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersTs_2, String))
                        ret.TxohsersTs(2) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersTs_3, String))
                        ret.TxohsersTs(3) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersTs_4, String))
                        ret.TxohsersTs(4) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersTs_5, String))
                        ret.TxohsersTs(5) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersTs_6, String))
                        ret.TxohsersTs(6) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersTs_7, String))
                        ret.TxohsersTs(7) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersTs_8, String))
                        ret.TxohsersTs(8) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersTs_9, String))
                        ret.TxohsersTs(9) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersTs_10, String))
                        ret.TxohsersTs(10) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersTs_11, String))
                        ret.TxohsersTs(11) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersTs_12, String))
                        ' Ic entries 1 to 12 fill TxohsersIc(0) through TxohsersIc(11) in the same
                        ' order.
                        ret.TxohsersIc(0) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersIc_1, String))
                        ret.TxohsersIc(1) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersIc_2, String))
                        ret.TxohsersIc(2) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersIc_3, String))
                        ret.TxohsersIc(3) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersIc_4, String))
                        ret.TxohsersIc(4) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersIc_5, String))
                        ret.TxohsersIc(5) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersIc_6, String))
                        ret.TxohsersIc(6) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersIc_7, String))
                        ret.TxohsersIc(7) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersIc_8, String))
                        ret.TxohsersIc(8) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersIc_9, String))
                        ret.TxohsersIc(9) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersIc_10, String))
                        ret.TxohsersIc(10) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersIc_11, String))
                        ret.TxohsersIc(11) = HPStrToVBStr(CType(TXOHSERS.sHPInt.TxohsersIc_12, String))
                        ' EmpeRate slots are filled through COMPToVar, so member 12 lands in index
                        ' 11.
                        ret.TxohsersEmpeRate(0) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmpeRate_1, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(1) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmpeRate_2, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(2) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmpeRate_3, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(3) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmpeRate_4, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(4) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmpeRate_5, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(5) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmpeRate_6, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(6) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmpeRate_7, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(7) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmpeRate_8, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(8) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmpeRate_9, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(9) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmpeRate_10, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(10) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmpeRate_11, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmpeRate(11) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmpeRate_12, String), NOTHING_RATE_VALUE)
                        ' EmprRate slots are filled the same way, finishing the twelfth entry of
                        ' every array.
                        ret.TxohsersEmprRate(0) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmprRate_1, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(1) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmprRate_2, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(2) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmprRate_3, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(3) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmprRate_4, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(4) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmprRate_5, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(5) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmprRate_6, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(6) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmprRate_7, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(7) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmprRate_8, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(8) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmprRate_9, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(9) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmprRate_10, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(10) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmprRate_11, String), NOTHING_RATE_VALUE)
                        ret.TxohsersEmprRate(11) = COMPToVar(CType(TXOHSERS.sHPInt.TxohsersEmprRate_12, String), NOTHING_RATE_VALUE)
                End Select

                ' Only reached when every conversion in the chosen branch has succeeded. A failure
                ' in any single field leaves no partial result, because control jumps straight to
                ' the Catch block.
                Return ret
            Catch ex As Exception
                ' A modal MsgBox shows the message and stack trace before anything else happens.
                ' The rethrow on the next line runs only after the user dismisses it.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXOHSERS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                ' Callers always receive an ApplicationException whatever the underlying error
                ' type was. The original message and stack trace travel only as text inside this
                ' exception's message.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXOHSERS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function



        ''' <summary>
        ''' The obj argument is not read. The text comes from the instance this method is called on,
        ''' so callers must invoke it on the value they want converted.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever,
                                   ByVal DataFormatString As String) As String _
           Implements IMasterfileRetriever.ObjectToString

            ' Forwards the format name unchanged to AsString, which is expected to treat names
            ' such as QDBI the same way FromString does.
            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Shadows hides any inherited member with this name. Interface calls reach this method
        ''' through the Implements clause, whatever that hiding does to direct calls.
        ''' </summary>
        Public Shadows Function StringToObject(ByVal str As String,
                                        ByVal DataFormatString As String) _
                                        As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            ' Builds a new TXOHSERS through FromString and converts it to the interface type,
            ' which boxes the structure. The caller then holds that boxed copy, not a reference to
            ' any existing variable.
            Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

    End Structure

End Class
