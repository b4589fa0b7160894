' Parses one fixed-layout record string into a TXUTRET structure of converted .NET values.
' FromString picks a layout from the format name: "QDBI" parses the text through the sQDBIInt
' intermediate, and anything else goes through sHPInt. The chosen intermediate's own FromString
' splits str into per-field character arrays, and each field is built into a String and passed to
' a QSSHPNET converter. Dates and rates use converters that differ by layout, while text uses
' HPStrToVBStr in both, and every value is stored on a fresh structure that is returned. The
' parsed intermediate is kept on the instance the method is called on, and any failure is shown in
' a message box and then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Partial Public Class PERPAY

#Region "  Public Enums used by PERPAY table  "




#End Region

#Region "  Compuware structures  "


#End Region

#Region "  Public Structures used by PERPAY table  "

    Partial Public Structure TXUTRET


        Implements IMasterfileRetriever

        ''' <summary>
        ''' Returns a new TXUTRET built from str rather than filling in the receiver. As a side
        ''' effect, the receiver's sQDBIInt or sHPInt field is overwritten with the parsed
        ''' intermediate, so calling this on a stored variable changes that variable. The
        ''' conversions below read the same field they have just assigned, so the returned value
        ''' depends only on str and DataFormatString, not on what the receiver held before.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXUTRET
            ' The intermediate parse and every field conversion all run inside this one Try. A
            ' failure in any single field therefore aborts the whole record, and the caller gets
            ' an exception instead of a partly filled TXUTRET.
            Try
                ' retVal starts from the TXUTRET(Nothing) constructor and is the only object the
                ' converted values are written to. The indexed writes below need each array field
                ' on retVal to exist with at least ten elements (indexes 0 to 9). Otherwise the
                ' first write to that array throws, and control goes to the Catch.
                Dim retVal As New TXUTRET(Nothing)
                ' The format name is upper-cased and trimmed before comparison, so " qdbi" or
                ' "Qdbi " both select the QDBI layout. Any other text, including an empty string
                ' or Nothing, fails this match and is read with the Case Else layout.
                Select Case Trim(UCase(DataFormatString))
                    ' In the QDBI layout, dates are decoded with HPUnsignedNumToVBDate, numbers
                    ' with HPUnsignedNumToVar, and text with HPStrToVBStr.
                    Case "QDBI"
                        ' The intermediate's FromString splits str into its fixed fields, and the
                        ' result is assigned back to Me.sQDBIInt before anything is read. Every
                        ' line below reads that field, so it always sees the record just parsed
                        ' rather than one left from an earlier call on this instance.
                        Me.sQDBIInt = Me.sQDBIInt.FromString(str)
                        ' Each field is handed to its converter as a String made with New String
                        ' from the intermediate's field. The same build-then-convert pattern is
                        ' used for every field in both branches.
                        retVal.TxutretEffDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxutretEffDate))
                        retVal.TxutretAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxutretAuditDate))
                        ' The audit id and the comment go through HPStrToVBStr here and in the
                        ' other layout alike. Only the date and numeric fields change converter
                        ' between the two layouts.
                        retVal.TxutretAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretAuditId))
                        retVal.TxutretComment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretComment))
                        ' Every rate converter call in both branches passes the same second
                        ' argument, 6. A rate field added next to these stays in line with them
                        ' only if it passes that value too.
                        retVal.TxutretCeRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretCeRate), 6)
                        retVal.TxutretCrRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretCrRate), 6)
                        retVal.TxutretNeRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretNeRate), 6)
                        retVal.TxutretNrRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretNrRate), 6)
                        retVal.TxutretNr401kRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretNr401kRate), 6)
                        ' The rate-table-valid field is converted as text with HPStrToVBStr,
                        ' unlike the numeric rate fields just above it.
                        retVal.TxutretRateTableValid = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretRateTableValid))
                        ' The repeating groups map the intermediate's one-based suffixes onto
                        ' zero-based array slots: TxutretXRs_1 fills TxutretXRs(0), and
                        ' TxutretXRs_10 fills TxutretXRs(9). This _n to (n - 1) mapping is used
                        ' for every group of ten in both branches.
                        retVal.TxutretXRs(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXRs_1))
                        retVal.TxutretXRs(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXRs_2))
                        retVal.TxutretXRs(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXRs_3))
                        retVal.TxutretXRs(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXRs_4))
                        retVal.TxutretXRs(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXRs_5))
                        retVal.TxutretXRs(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXRs_6))
                        retVal.TxutretXRs(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXRs_7))
                        retVal.TxutretXRs(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXRs_8))
                        retVal.TxutretXRs(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXRs_9))
                        retVal.TxutretXRs(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXRs_10))
                        ' TxutretXSded is filled as text in the same shifted order; for example,
                        ' TxutretXSded_4 lands in TxutretXSded(3). All ten slots are written on
                        ' each call, whatever the record holds.
                        retVal.TxutretXSded(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXSded_1))
                        retVal.TxutretXSded(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXSded_2))
                        retVal.TxutretXSded(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXSded_3))
                        retVal.TxutretXSded(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXSded_4))
                        retVal.TxutretXSded(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXSded_5))
                        retVal.TxutretXSded(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXSded_6))
                        retVal.TxutretXSded(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXSded_7))
                        retVal.TxutretXSded(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXSded_8))
                        retVal.TxutretXSded(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXSded_9))
                        retVal.TxutretXSded(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXSded_10))
                        ' The rate groups use the numeric converter with the same 6 as the single
                        ' rates above. For instance, TxutretXEeRate_7 is decoded into
                        ' TxutretXEeRate(6).
                        retVal.TxutretXEeRate(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXEeRate_1), 6)
                        retVal.TxutretXEeRate(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXEeRate_2), 6)
                        retVal.TxutretXEeRate(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXEeRate_3), 6)
                        retVal.TxutretXEeRate(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXEeRate_4), 6)
                        retVal.TxutretXEeRate(4) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXEeRate_5), 6)
                        retVal.TxutretXEeRate(5) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXEeRate_6), 6)
                        retVal.TxutretXEeRate(6) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXEeRate_7), 6)
                        retVal.TxutretXEeRate(7) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXEeRate_8), 6)
                        retVal.TxutretXEeRate(8) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXEeRate_9), 6)
                        retVal.TxutretXEeRate(9) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXEeRate_10), 6)
                        ' TxutretXBoRate follows the same pattern: ten numeric slots, each decoded
                        ' from the suffix one higher than its index.
                        retVal.TxutretXBoRate(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXBoRate_1), 6)
                        retVal.TxutretXBoRate(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXBoRate_2), 6)
                        retVal.TxutretXBoRate(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXBoRate_3), 6)
                        retVal.TxutretXBoRate(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXBoRate_4), 6)
                        retVal.TxutretXBoRate(4) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXBoRate_5), 6)
                        retVal.TxutretXBoRate(5) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXBoRate_6), 6)
                        retVal.TxutretXBoRate(6) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXBoRate_7), 6)
                        retVal.TxutretXBoRate(7) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXBoRate_8), 6)
                        retVal.TxutretXBoRate(8) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXBoRate_9), 6)
                        retVal.TxutretXBoRate(9) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXBoRate_10), 6)
                        ' TxutretXErRate is decoded the same way, with TxutretXErRate_1 going to
                        ' slot 0 and TxutretXErRate_10 going to slot 9.
                        retVal.TxutretXErRate(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXErRate_1), 6)
                        retVal.TxutretXErRate(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXErRate_2), 6)
                        retVal.TxutretXErRate(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXErRate_3), 6)
                        retVal.TxutretXErRate(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXErRate_4), 6)
                        retVal.TxutretXErRate(4) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXErRate_5), 6)
                        retVal.TxutretXErRate(5) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXErRate_6), 6)
                        retVal.TxutretXErRate(6) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXErRate_7), 6)
                        retVal.TxutretXErRate(7) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXErRate_8), 6)
                        retVal.TxutretXErRate(8) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXErRate_9), 6)
                        retVal.TxutretXErRate(9) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXErRate_10), 6)
                        ' TxutretX401kRate holds ten numeric values, kept apart from the single
                        ' TxutretNr401kRate field converted earlier.
                        retVal.TxutretX401kRate(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX401kRate_1), 6)
                        retVal.TxutretX401kRate(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX401kRate_2), 6)
                        retVal.TxutretX401kRate(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX401kRate_3), 6)
                        retVal.TxutretX401kRate(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX401kRate_4), 6)
                        retVal.TxutretX401kRate(4) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX401kRate_5), 6)
                        retVal.TxutretX401kRate(5) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX401kRate_6), 6)
                        retVal.TxutretX401kRate(6) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX401kRate_7), 6)
                        retVal.TxutretX401kRate(7) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX401kRate_8), 6)
                        retVal.TxutretX401kRate(8) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX401kRate_9), 6)
                        retVal.TxutretX401kRate(9) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX401kRate_10), 6)
                        ' TxutretX457Rate is another group of ten numeric values using the same
                        ' converter and the same second argument.
                        retVal.TxutretX457Rate(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX457Rate_1), 6)
                        retVal.TxutretX457Rate(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX457Rate_2), 6)
                        retVal.TxutretX457Rate(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX457Rate_3), 6)
                        retVal.TxutretX457Rate(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX457Rate_4), 6)
                        retVal.TxutretX457Rate(4) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX457Rate_5), 6)
                        retVal.TxutretX457Rate(5) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX457Rate_6), 6)
                        retVal.TxutretX457Rate(6) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX457Rate_7), 6)
                        retVal.TxutretX457Rate(7) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX457Rate_8), 6)
                        retVal.TxutretX457Rate(8) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX457Rate_9), 6)
                        retVal.TxutretX457Rate(9) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretX457Rate_10), 6)
                        ' TxutretXOthRate completes the numeric groups in this branch. After this,
                        ' the remaining groups are text.
                        retVal.TxutretXOthRate(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXOthRate_1), 6)
                        retVal.TxutretXOthRate(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXOthRate_2), 6)
                        retVal.TxutretXOthRate(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXOthRate_3), 6)
                        retVal.TxutretXOthRate(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXOthRate_4), 6)
                        retVal.TxutretXOthRate(4) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXOthRate_5), 6)
                        retVal.TxutretXOthRate(5) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXOthRate_6), 6)
                        retVal.TxutretXOthRate(6) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXOthRate_7), 6)
                        retVal.TxutretXOthRate(7) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXOthRate_8), 6)
                        retVal.TxutretXOthRate(8) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXOthRate_9), 6)
                        retVal.TxutretXOthRate(9) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxutretXOthRate_10), 6)
                        ' TxutretXFund is read as text with HPStrToVBStr, so it is not passed the
                        ' numeric argument used by the rate groups.
                        retVal.TxutretXFund(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXFund_1))
                        retVal.TxutretXFund(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXFund_2))
                        retVal.TxutretXFund(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXFund_3))
                        retVal.TxutretXFund(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXFund_4))
                        retVal.TxutretXFund(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXFund_5))
                        retVal.TxutretXFund(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXFund_6))
                        retVal.TxutretXFund(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXFund_7))
                        retVal.TxutretXFund(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXFund_8))
                        retVal.TxutretXFund(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXFund_9))
                        retVal.TxutretXFund(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXFund_10))
                        ' TxutretXUsrsType is ten text values, filled in the same _n to (n - 1)
                        ' order.
                        retVal.TxutretXUsrsType(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXUsrsType_1))
                        retVal.TxutretXUsrsType(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXUsrsType_2))
                        retVal.TxutretXUsrsType(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXUsrsType_3))
                        retVal.TxutretXUsrsType(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXUsrsType_4))
                        retVal.TxutretXUsrsType(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXUsrsType_5))
                        retVal.TxutretXUsrsType(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXUsrsType_6))
                        retVal.TxutretXUsrsType(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXUsrsType_7))
                        retVal.TxutretXUsrsType(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXUsrsType_8))
                        retVal.TxutretXUsrsType(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXUsrsType_9))
                        retVal.TxutretXUsrsType(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXUsrsType_10))
                        ' TxutretXEeTs is the last group read in the QDBI layout. Once it is
                        ' filled, control skips past Case Else to the return.
                        retVal.TxutretXEeTs(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXEeTs_1))
                        retVal.TxutretXEeTs(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXEeTs_2))
                        retVal.TxutretXEeTs(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXEeTs_3))
                        retVal.TxutretXEeTs(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXEeTs_4))
                        retVal.TxutretXEeTs(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXEeTs_5))
                        retVal.TxutretXEeTs(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXEeTs_6))
                        retVal.TxutretXEeTs(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXEeTs_7))
                        retVal.TxutretXEeTs(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXEeTs_8))
                        retVal.TxutretXEeTs(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXEeTs_9))
                        retVal.TxutretXEeTs(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxutretXEeTs_10))
                    ' Any format name other than QDBI uses this layout, so this branch is also
                    ' where a misspelled, empty or missing format name ends up. No error is raised
                    ' for an unrecognised name.
                    Case Else
                        ' Here str is parsed through sHPInt instead, and the result replaces
                        ' Me.sHPInt. Me.sQDBIInt is left untouched, so the receiver may still hold
                        ' a QDBI parse from an earlier call alongside this one.
                        Me.sHPInt = Me.sHPInt.FromString(str)
                        ' In this layout, dates go through COMPToVBDate instead of
                        ' HPUnsignedNumToVBDate. Both branches fill the same set of retVal fields
                        ' from same-named intermediate fields, so a field added to or removed from
                        ' one branch needs the matching edit in the other.
                        retVal.TxutretEffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.TxutretEffDate))
                        retVal.TxutretAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.TxutretAuditDate))
                        ' Text fields use HPStrToVBStr here as well, so they are decoded the same
                        ' way whichever layout was chosen.
                        retVal.TxutretAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretAuditId))
                        retVal.TxutretComment = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretComment))
                        ' Rates go through COMPToVar with the same second argument, 6, used in the
                        ' QDBI branch; only the converter function differs.
                        retVal.TxutretCeRate = QSSHPNET.COMPToVar(New String(sHPInt.TxutretCeRate), 6)
                        retVal.TxutretCrRate = QSSHPNET.COMPToVar(New String(sHPInt.TxutretCrRate), 6)
                        retVal.TxutretNeRate = QSSHPNET.COMPToVar(New String(sHPInt.TxutretNeRate), 6)
                        retVal.TxutretNrRate = QSSHPNET.COMPToVar(New String(sHPInt.TxutretNrRate), 6)
                        retVal.TxutretNr401kRate = QSSHPNET.COMPToVar(New String(sHPInt.TxutretNr401kRate), 6)
                        ' The rate-table-valid field is text in this layout too, converted with
                        ' HPStrToVBStr rather than COMPToVar.
                        retVal.TxutretRateTableValid = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretRateTableValid))
                        ' The groups of ten use the same one-based-suffix to zero-based-index
                        ' mapping as the QDBI branch; for example, TxutretXRs_5 fills
                        ' TxutretXRs(4).
                        retVal.TxutretXRs(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXRs_1))
                        retVal.TxutretXRs(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXRs_2))
                        retVal.TxutretXRs(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXRs_3))
                        retVal.TxutretXRs(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXRs_4))
                        retVal.TxutretXRs(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXRs_5))
                        retVal.TxutretXRs(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXRs_6))
                        retVal.TxutretXRs(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXRs_7))
                        retVal.TxutretXRs(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXRs_8))
                        retVal.TxutretXRs(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXRs_9))
                        retVal.TxutretXRs(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXRs_10))
                        ' TxutretXSded is text here as in the other layout, and all ten slots are
                        ' overwritten on every call.
                        retVal.TxutretXSded(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXSded_1))
                        retVal.TxutretXSded(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXSded_2))
                        retVal.TxutretXSded(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXSded_3))
                        retVal.TxutretXSded(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXSded_4))
                        retVal.TxutretXSded(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXSded_5))
                        retVal.TxutretXSded(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXSded_6))
                        retVal.TxutretXSded(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXSded_7))
                        retVal.TxutretXSded(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXSded_8))
                        retVal.TxutretXSded(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXSded_9))
                        retVal.TxutretXSded(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXSded_10))
                        ' The numeric groups from here to TxutretXOthRate use COMPToVar.
                        ' TxutretXEeRate_9, for instance, is decoded into TxutretXEeRate(8).
                        retVal.TxutretXEeRate(0) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXEeRate_1), 6)
                        retVal.TxutretXEeRate(1) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXEeRate_2), 6)
                        retVal.TxutretXEeRate(2) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXEeRate_3), 6)
                        retVal.TxutretXEeRate(3) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXEeRate_4), 6)
                        retVal.TxutretXEeRate(4) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXEeRate_5), 6)
                        retVal.TxutretXEeRate(5) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXEeRate_6), 6)
                        retVal.TxutretXEeRate(6) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXEeRate_7), 6)
                        retVal.TxutretXEeRate(7) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXEeRate_8), 6)
                        retVal.TxutretXEeRate(8) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXEeRate_9), 6)
                        retVal.TxutretXEeRate(9) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXEeRate_10), 6)
                        ' TxutretXBoRate is ten numeric slots, in the same order and with the same
                        ' second argument as the QDBI branch.
                        retVal.TxutretXBoRate(0) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXBoRate_1), 6)
                        retVal.TxutretXBoRate(1) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXBoRate_2), 6)
                        retVal.TxutretXBoRate(2) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXBoRate_3), 6)
                        retVal.TxutretXBoRate(3) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXBoRate_4), 6)
                        retVal.TxutretXBoRate(4) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXBoRate_5), 6)
                        retVal.TxutretXBoRate(5) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXBoRate_6), 6)
                        retVal.TxutretXBoRate(6) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXBoRate_7), 6)
                        retVal.TxutretXBoRate(7) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXBoRate_8), 6)
                        retVal.TxutretXBoRate(8) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXBoRate_9), 6)
                        retVal.TxutretXBoRate(9) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXBoRate_10), 6)
                        ' TxutretXErRate mirrors its QDBI counterpart slot for slot; only the
                        ' decoding function differs.
                        retVal.TxutretXErRate(0) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXErRate_1), 6)
                        retVal.TxutretXErRate(1) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXErRate_2), 6)
                        retVal.TxutretXErRate(2) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXErRate_3), 6)
                        retVal.TxutretXErRate(3) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXErRate_4), 6)
                        retVal.TxutretXErRate(4) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXErRate_5), 6)
                        retVal.TxutretXErRate(5) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXErRate_6), 6)
                        retVal.TxutretXErRate(6) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXErRate_7), 6)
                        retVal.TxutretXErRate(7) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXErRate_8), 6)
                        retVal.TxutretXErRate(8) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXErRate_9), 6)
                        retVal.TxutretXErRate(9) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXErRate_10), 6)
                        ' TxutretX401kRate is decoded here separately from the single
                        ' TxutretNr401kRate value converted above.
                        retVal.TxutretX401kRate(0) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX401kRate_1), 6)
                        retVal.TxutretX401kRate(1) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX401kRate_2), 6)
                        retVal.TxutretX401kRate(2) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX401kRate_3), 6)
                        retVal.TxutretX401kRate(3) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX401kRate_4), 6)
                        retVal.TxutretX401kRate(4) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX401kRate_5), 6)
                        retVal.TxutretX401kRate(5) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX401kRate_6), 6)
                        retVal.TxutretX401kRate(6) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX401kRate_7), 6)
                        retVal.TxutretX401kRate(7) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX401kRate_8), 6)
                        retVal.TxutretX401kRate(8) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX401kRate_9), 6)
                        retVal.TxutretX401kRate(9) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX401kRate_10), 6)
                        ' TxutretX457Rate uses the same COMPToVar call shape as the other rate
                        ' groups in this branch.
                        retVal.TxutretX457Rate(0) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX457Rate_1), 6)
                        retVal.TxutretX457Rate(1) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX457Rate_2), 6)
                        retVal.TxutretX457Rate(2) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX457Rate_3), 6)
                        retVal.TxutretX457Rate(3) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX457Rate_4), 6)
                        retVal.TxutretX457Rate(4) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX457Rate_5), 6)
                        retVal.TxutretX457Rate(5) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX457Rate_6), 6)
                        retVal.TxutretX457Rate(6) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX457Rate_7), 6)
                        retVal.TxutretX457Rate(7) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX457Rate_8), 6)
                        retVal.TxutretX457Rate(8) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX457Rate_9), 6)
                        retVal.TxutretX457Rate(9) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretX457Rate_10), 6)
                        ' TxutretXOthRate is the last numeric group. The groups after it are text
                        ' and do not take the extra argument.
                        retVal.TxutretXOthRate(0) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXOthRate_1), 6)
                        retVal.TxutretXOthRate(1) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXOthRate_2), 6)
                        retVal.TxutretXOthRate(2) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXOthRate_3), 6)
                        retVal.TxutretXOthRate(3) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXOthRate_4), 6)
                        retVal.TxutretXOthRate(4) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXOthRate_5), 6)
                        retVal.TxutretXOthRate(5) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXOthRate_6), 6)
                        retVal.TxutretXOthRate(6) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXOthRate_7), 6)
                        retVal.TxutretXOthRate(7) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXOthRate_8), 6)
                        retVal.TxutretXOthRate(8) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXOthRate_9), 6)
                        retVal.TxutretXOthRate(9) = QSSHPNET.COMPToVar(New String(sHPInt.TxutretXOthRate_10), 6)
                        ' TxutretXFund is converted as text with HPStrToVBStr, matching the QDBI
                        ' branch.
                        retVal.TxutretXFund(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXFund_1))
                        retVal.TxutretXFund(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXFund_2))
                        retVal.TxutretXFund(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXFund_3))
                        retVal.TxutretXFund(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXFund_4))
                        retVal.TxutretXFund(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXFund_5))
                        retVal.TxutretXFund(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXFund_6))
                        retVal.TxutretXFund(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXFund_7))
                        retVal.TxutretXFund(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXFund_8))
                        retVal.TxutretXFund(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXFund_9))
                        retVal.TxutretXFund(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXFund_10))
                        ' TxutretXUsrsType is ten text values, with slot 0 taken from
                        ' TxutretXUsrsType_1.
                        retVal.TxutretXUsrsType(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXUsrsType_1))
                        retVal.TxutretXUsrsType(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXUsrsType_2))
                        retVal.TxutretXUsrsType(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXUsrsType_3))
                        retVal.TxutretXUsrsType(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXUsrsType_4))
                        retVal.TxutretXUsrsType(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXUsrsType_5))
                        retVal.TxutretXUsrsType(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXUsrsType_6))
                        retVal.TxutretXUsrsType(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXUsrsType_7))
                        retVal.TxutretXUsrsType(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXUsrsType_8))
                        retVal.TxutretXUsrsType(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXUsrsType_9))
                        retVal.TxutretXUsrsType(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXUsrsType_10))
                        ' TxutretXEeTs is the last field read in either layout. After it, control
                        ' leaves the Select and returns retVal.
                        retVal.TxutretXEeTs(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXEeTs_1))
                        retVal.TxutretXEeTs(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXEeTs_2))
                        retVal.TxutretXEeTs(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXEeTs_3))
                        retVal.TxutretXEeTs(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXEeTs_4))
                        retVal.TxutretXEeTs(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXEeTs_5))
                        retVal.TxutretXEeTs(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXEeTs_6))
                        retVal.TxutretXEeTs(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXEeTs_7))
                        retVal.TxutretXEeTs(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXEeTs_8))
                        retVal.TxutretXEeTs(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXEeTs_9))
                        retVal.TxutretXEeTs(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxutretXEeTs_10))
                End Select
                ' Assigning to the function name sets the return value. This line is reached only
                ' when the parse and every conversion have succeeded, and it hands back retVal,
                ' not Me.
                FromString = retVal
            Catch ex As Exception
                ' MsgBox shows a modal box and waits for it to be closed before the rethrow on the
                ' next line runs, so the caller sees the exception only after someone dismisses
                ' it. The text names the class and structure literally and appends the original
                ' message and stack trace.
                MsgBox("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "TXUTRET" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new ApplicationException repeats the same text as the message box. The
                ' original exception object is not attached, only its message and stack trace as
                ' text, so a caller that catches this can tell what went wrong only by reading
                ' that message.
                Throw New ApplicationException("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "TXUTRET" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

#Region "  Compuware structures  "


#End Region

    End Structure
#End Region


End Class
