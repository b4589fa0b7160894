' Builds a fixed-layout text record from the pay-history values held in D_PAY_HISTORY, in one of
' two layouts chosen by the DataFormatString argument. A value of QDBI fills the sQDBIInt buffer,
' and any other value fills sHPInt. In both branches each field of the structure is converted by a
' QSSHPNET helper, turned into a char array and stored in the matching buffer member; the buffer's
' own AsString then produces the result. Text fields fall back to blanks when Nothing, arrays are
' unpacked element by element into numbered members, and a failure during conversion is shown in a
' message box and then rethrown as an ApplicationException.
Imports System.Math
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region "Structures - data used by class"
#Region "D_PAY_HISTORY - Data structure"
    Partial Public Structure D_PAY_HISTORY
        Implements TELTANORNetBase.IMasterfileRetriever

#Region " AsString - Returns data structure contents "

#Region "DataFormatString - (QDBI default) QDBI for ISAM files, HP for sequential files"

        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString, so callers holding the structure through that
        ''' interface reach this method. The argument only selects the branch and is not used
        ''' otherwise. Both branches write into a buffer field of this structure rather than into a
        ''' local, so the buffer contents are replaced on each call and remain there afterwards.
        ''' </summary>
        Public Overloads Function AsString(DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' Assigned only on the success path of whichever branch runs. Each branch either
            ' assigns it or throws, so the final Return never sees it unset.
            Dim ReturnString As String
            ' Trim and UCase make the match lenient: " qdbi" and "Qdbi " both select the QDBI
            ' branch. Any other text, a misspelling included, silently takes the Case Else layout
            ' instead of failing.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' Each text field below follows one pattern. A Nothing value is replaced by
                    ' Space(n), and any other value is padded with PadRight(n) to the same n that
                    ' is passed to the helper. PadRight never shortens, so a value longer than n
                    ' reaches the helper at its full length. For example, a PphQtNo of "3" is sent
                    ' as "3 " with width 2, and a Nothing PphQtNo is sent as two spaces.
                    Try
                        'convert data items to QDBI formats 
                        With sQDBIInt
                            ' Convert from string to QDBI formats
                            '   id
                            '   numeric
                            '   date
                            '   string

                            If Not PphDiSsn Is Nothing Then .PphDiSsn = QSSHPNET.InflateString(PphDiSsn.PadRight(3), 3, "0", False).ToCharArray Else .PphDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                            ' Numeric and date members get no Nothing check, and the raw value
                            ' goes straight to the helper: nine digits and no decimals here. The
                            ' SSN id just above is the only text field in this branch sent through
                            ' InflateString (width 3, fill character "0") instead of VBStrToHPStr.
                            .PphSsn = QSSHPNET.VarToHPUnsignedNum(PphSsn, 9, 0).ToCharArray
                            ' The year is the only field routed through VBStrToQDBIYear, with a
                            ' four-character width and the "XXXX" argument. The Case Else branch
                            ' instead treats PphYrNo as a plain two-character string.
                            If Not PphYrNo Is Nothing Then .PphYrNo = QSSHPNET.VBStrToQDBIYear(PphYrNo.PadRight(4), "XXXX").ToCharArray Else .PphYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                            If Not PphQtNo Is Nothing Then .PphQtNo = QSSHPNET.VBStrToHPStr(PphQtNo.PadRight(2), 2).ToCharArray Else .PphQtNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' Eight digits and no decimals; the other branch uses the same call
                            ' and width for PphWrNo.
                            .PphWrNo = QSSHPNET.VarToHPUnsignedNum(PphWrNo, 8, 0).ToCharArray
                            ' The three period dates and both audit dates use
                            ' VBDateToHPUnsignedNum here, while the other branch uses VBDateToCOMP
                            ' for the same fields. The two layouts therefore differ even for
                            ' identical values.
                            .PphDatePaid = QSSHPNET.VBDateToHPUnsignedNum(PphDatePaid).ToCharArray
                            .PphDatePerStart = QSSHPNET.VBDateToHPUnsignedNum(PphDatePerStart).ToCharArray
                            .PphDatePerEnd = QSSHPNET.VBDateToHPUnsignedNum(PphDatePerEnd).ToCharArray
                            If Not PphPcNo Is Nothing Then .PphPcNo = QSSHPNET.VBStrToHPStr(PphPcNo.PadRight(2), 2).ToCharArray Else .PphPcNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphRsNo Is Nothing Then .PphRsNo = QSSHPNET.VBStrToHPStr(PphRsNo.PadRight(2), 2).ToCharArray Else .PphRsNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphBankTrType Is Nothing Then .PphBankTrType = QSSHPNET.VBStrToHPStr(PphBankTrType.PadRight(2), 2).ToCharArray Else .PphBankTrType = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' The five tax codes come from a zero-based array and land in members
                            ' numbered 1 to 5, so PphTaiTaxCc(0) becomes PphTaiTaxCc_1. The array
                            ' must exist and hold at least five elements. A Nothing array or a
                            ' shorter one raises an exception, which the Catch below turns into
                            ' the message box and ApplicationException. Each element gets its own
                            ' Nothing check, so a missing code becomes two blanks.
                            If Not PphTaiTaxCc(0) Is Nothing Then .PphTaiTaxCc_1 = QSSHPNET.VBStrToHPStr(PphTaiTaxCc(0).PadRight(2), 2).ToCharArray Else .PphTaiTaxCc_1 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphTaiTaxCc(1) Is Nothing Then .PphTaiTaxCc_2 = QSSHPNET.VBStrToHPStr(PphTaiTaxCc(1).PadRight(2), 2).ToCharArray Else .PphTaiTaxCc_2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphTaiTaxCc(2) Is Nothing Then .PphTaiTaxCc_3 = QSSHPNET.VBStrToHPStr(PphTaiTaxCc(2).PadRight(2), 2).ToCharArray Else .PphTaiTaxCc_3 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphTaiTaxCc(3) Is Nothing Then .PphTaiTaxCc_4 = QSSHPNET.VBStrToHPStr(PphTaiTaxCc(3).PadRight(2), 2).ToCharArray Else .PphTaiTaxCc_4 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphTaiTaxCc(4) Is Nothing Then .PphTaiTaxCc_5 = QSSHPNET.VBStrToHPStr(PphTaiTaxCc(4).PadRight(2), 2).ToCharArray Else .PphTaiTaxCc_5 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphWrType Is Nothing Then .PphWrType = QSSHPNET.VBStrToHPStr(PphWrType.PadRight(1), 1).ToCharArray Else .PphWrType = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Not PphWrFlag Is Nothing Then .PphWrFlag = QSSHPNET.VBStrToHPStr(PphWrFlag.PadRight(1), 1).ToCharArray Else .PphWrFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            .PphAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PphAuditDate).ToCharArray
                            .PphAuditTime = QSSHPNET.VarToHPUnsignedNum(PphAuditTime, 8, 0).ToCharArray
                            ' The audit user ids are eight characters wide in this layout but four
                            ' in the Case Else layout.
                            If Not PphAuditId Is Nothing Then .PphAuditId = QSSHPNET.VBStrToHPStr(PphAuditId.PadRight(8), 8).ToCharArray Else .PphAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not PphAuditSource Is Nothing Then .PphAuditSource = QSSHPNET.VBStrToHPStr(PphAuditSource.PadRight(2), 2).ToCharArray Else .PphAuditSource = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            .PphAuditDateChg = QSSHPNET.VBDateToHPUnsignedNum(PphAuditDateChg).ToCharArray
                            .PphAuditTimeChg = QSSHPNET.VarToHPUnsignedNum(PphAuditTimeChg, 8, 0).ToCharArray
                            If Not PphAuditIdChg Is Nothing Then .PphAuditIdChg = QSSHPNET.VBStrToHPStr(PphAuditIdChg.PadRight(8), 8).ToCharArray Else .PphAuditIdChg = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not PphAuditSourceChg Is Nothing Then .PphAuditSourceChg = QSSHPNET.VBStrToHPStr(PphAuditSourceChg.PadRight(2), 2).ToCharArray Else .PphAuditSourceChg = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphPayLoc Is Nothing Then .PphPayLoc = QSSHPNET.VBStrToHPStr(PphPayLoc.PadRight(4), 4).ToCharArray Else .PphPayLoc = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            If Not PphTaxCalcType Is Nothing Then .PphTaxCalcType = QSSHPNET.VBStrToHPStr(PphTaxCalcType.PadRight(1), 1).ToCharArray Else .PphTaxCalcType = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Not PphAnnTaxFactor Is Nothing Then .PphAnnTaxFactor = QSSHPNET.VBStrToHPStr(PphAnnTaxFactor.PadRight(2), 2).ToCharArray Else .PphAnnTaxFactor = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' Filler is copied from the structure rather than blanked, so whatever
                            ' text it holds, padded to three characters, is written into the
                            ' record.
                            If Not PphFiller Is Nothing Then .PphFiller = QSSHPNET.VBStrToHPStr(PphFiller.PadRight(3), 3).ToCharArray Else .PphFiller = QSSHPNET.VBStrToHPStr(Space(3), 3).ToCharArray
                            ' From here on, every money amount in this branch goes through
                            ' VarToQDBISignedNum with the same arguments, 7 and 2. The Case Else
                            ' branch passes the same amounts to VarToCOMP3 with 5 and 2. Amounts
                            ' get no Nothing check, so such cases are left to the helper.
                            .PphRegGross = QSSHPNET.VarToQDBISignedNum(PphRegGross, 7, 2).ToCharArray
                            .PphFedGross = QSSHPNET.VarToQDBISignedNum(PphFedGross, 7, 2).ToCharArray
                            .PphCetaGross = QSSHPNET.VarToQDBISignedNum(PphCetaGross, 7, 2).ToCharArray
                            .PphExemGross = QSSHPNET.VarToQDBISignedNum(PphExemGross, 7, 2).ToCharArray
                            .PphCarGross = QSSHPNET.VarToQDBISignedNum(PphCarGross, 7, 2).ToCharArray
                            ' Array-backed amounts follow the tax-code rule: index 0 maps to
                            ' member _1. PphImputedGross, PphTaiGross, PphTsa, PphNtxGross,
                            ' PphTaiTax and PphCatAmt need five elements. PphRetSPaid, PphRetSTs,
                            ' PphRetSEmpr and PphRfu need three, and PphMiscRfu and PphRfu2 need
                            ' two. A shorter or missing array ends in the Catch.
                            .PphImputedGross_1 = QSSHPNET.VarToQDBISignedNum(PphImputedGross(0), 7, 2).ToCharArray
                            .PphImputedGross_2 = QSSHPNET.VarToQDBISignedNum(PphImputedGross(1), 7, 2).ToCharArray
                            .PphImputedGross_3 = QSSHPNET.VarToQDBISignedNum(PphImputedGross(2), 7, 2).ToCharArray
                            .PphImputedGross_4 = QSSHPNET.VarToQDBISignedNum(PphImputedGross(3), 7, 2).ToCharArray
                            .PphImputedGross_5 = QSSHPNET.VarToQDBISignedNum(PphImputedGross(4), 7, 2).ToCharArray
                            .PphTaiGross_1 = QSSHPNET.VarToQDBISignedNum(PphTaiGross(0), 7, 2).ToCharArray
                            .PphTaiGross_2 = QSSHPNET.VarToQDBISignedNum(PphTaiGross(1), 7, 2).ToCharArray
                            .PphTaiGross_3 = QSSHPNET.VarToQDBISignedNum(PphTaiGross(2), 7, 2).ToCharArray
                            .PphTaiGross_4 = QSSHPNET.VarToQDBISignedNum(PphTaiGross(3), 7, 2).ToCharArray
                            .PphTaiGross_5 = QSSHPNET.VarToQDBISignedNum(PphTaiGross(4), 7, 2).ToCharArray
                            .PphTsa_1 = QSSHPNET.VarToQDBISignedNum(PphTsa(0), 7, 2).ToCharArray
                            .PphTsa_2 = QSSHPNET.VarToQDBISignedNum(PphTsa(1), 7, 2).ToCharArray
                            .PphTsa_3 = QSSHPNET.VarToQDBISignedNum(PphTsa(2), 7, 2).ToCharArray
                            .PphTsa_4 = QSSHPNET.VarToQDBISignedNum(PphTsa(3), 7, 2).ToCharArray
                            .PphTsa_5 = QSSHPNET.VarToQDBISignedNum(PphTsa(4), 7, 2).ToCharArray
                            .PphDefComp = QSSHPNET.VarToQDBISignedNum(PphDefComp, 7, 2).ToCharArray
                            .PphNtxGross_1 = QSSHPNET.VarToQDBISignedNum(PphNtxGross(0), 7, 2).ToCharArray
                            .PphNtxGross_2 = QSSHPNET.VarToQDBISignedNum(PphNtxGross(1), 7, 2).ToCharArray
                            .PphNtxGross_3 = QSSHPNET.VarToQDBISignedNum(PphNtxGross(2), 7, 2).ToCharArray
                            .PphNtxGross_4 = QSSHPNET.VarToQDBISignedNum(PphNtxGross(3), 7, 2).ToCharArray
                            .PphNtxGross_5 = QSSHPNET.VarToQDBISignedNum(PphNtxGross(4), 7, 2).ToCharArray
                            .PphTaiTax_1 = QSSHPNET.VarToQDBISignedNum(PphTaiTax(0), 7, 2).ToCharArray
                            .PphTaiTax_2 = QSSHPNET.VarToQDBISignedNum(PphTaiTax(1), 7, 2).ToCharArray
                            .PphTaiTax_3 = QSSHPNET.VarToQDBISignedNum(PphTaiTax(2), 7, 2).ToCharArray
                            .PphTaiTax_4 = QSSHPNET.VarToQDBISignedNum(PphTaiTax(3), 7, 2).ToCharArray
                            .PphTaiTax_5 = QSSHPNET.VarToQDBISignedNum(PphTaiTax(4), 7, 2).ToCharArray
                            .PphFicaGross = QSSHPNET.VarToQDBISignedNum(PphFicaGross, 7, 2).ToCharArray
                            .PphFica = QSSHPNET.VarToQDBISignedNum(PphFica, 7, 2).ToCharArray
                            .PphMedicareGross = QSSHPNET.VarToQDBISignedNum(PphMedicareGross, 7, 2).ToCharArray
                            .PphMedicare = QSSHPNET.VarToQDBISignedNum(PphMedicare, 7, 2).ToCharArray
                            .PphSurvBen = QSSHPNET.VarToQDBISignedNum(PphSurvBen, 7, 2).ToCharArray
                            .PphSdiGross = QSSHPNET.VarToQDBISignedNum(PphSdiGross, 7, 2).ToCharArray
                            .PphSdi = QSSHPNET.VarToQDBISignedNum(PphSdi, 7, 2).ToCharArray
                            .PphSuiGross = QSSHPNET.VarToQDBISignedNum(PphSuiGross, 7, 2).ToCharArray
                            .PphSui = QSSHPNET.VarToQDBISignedNum(PphSui, 7, 2).ToCharArray
                            .PphRetSPaid_1 = QSSHPNET.VarToQDBISignedNum(PphRetSPaid(0), 7, 2).ToCharArray
                            .PphRetSPaid_2 = QSSHPNET.VarToQDBISignedNum(PphRetSPaid(1), 7, 2).ToCharArray
                            .PphRetSPaid_3 = QSSHPNET.VarToQDBISignedNum(PphRetSPaid(2), 7, 2).ToCharArray
                            .PphDed = QSSHPNET.VarToQDBISignedNum(PphDed, 7, 2).ToCharArray
                            .PphEic = QSSHPNET.VarToQDBISignedNum(PphEic, 7, 2).ToCharArray
                            .PphNetPay = QSSHPNET.VarToQDBISignedNum(PphNetPay, 7, 2).ToCharArray
                            .PphRetSTs_1 = QSSHPNET.VarToQDBISignedNum(PphRetSTs(0), 7, 2).ToCharArray
                            .PphRetSTs_2 = QSSHPNET.VarToQDBISignedNum(PphRetSTs(1), 7, 2).ToCharArray
                            .PphRetSTs_3 = QSSHPNET.VarToQDBISignedNum(PphRetSTs(2), 7, 2).ToCharArray
                            .PphRetSEmpr_1 = QSSHPNET.VarToQDBISignedNum(PphRetSEmpr(0), 7, 2).ToCharArray
                            .PphRetSEmpr_2 = QSSHPNET.VarToQDBISignedNum(PphRetSEmpr(1), 7, 2).ToCharArray
                            .PphRetSEmpr_3 = QSSHPNET.VarToQDBISignedNum(PphRetSEmpr(2), 7, 2).ToCharArray
                            .PphFicaEmpr = QSSHPNET.VarToQDBISignedNum(PphFicaEmpr, 7, 2).ToCharArray
                            .PphMediEmpr = QSSHPNET.VarToQDBISignedNum(PphMediEmpr, 7, 2).ToCharArray
                            .PphRfu_1 = QSSHPNET.VarToQDBISignedNum(PphRfu(0), 7, 2).ToCharArray
                            .PphRfu_2 = QSSHPNET.VarToQDBISignedNum(PphRfu(1), 7, 2).ToCharArray
                            .PphRfu_3 = QSSHPNET.VarToQDBISignedNum(PphRfu(2), 7, 2).ToCharArray
                            .PphCatAmt_1 = QSSHPNET.VarToQDBISignedNum(PphCatAmt(0), 7, 2).ToCharArray
                            .PphCatAmt_2 = QSSHPNET.VarToQDBISignedNum(PphCatAmt(1), 7, 2).ToCharArray
                            .PphCatAmt_3 = QSSHPNET.VarToQDBISignedNum(PphCatAmt(2), 7, 2).ToCharArray
                            .PphCatAmt_4 = QSSHPNET.VarToQDBISignedNum(PphCatAmt(3), 7, 2).ToCharArray
                            .PphCatAmt_5 = QSSHPNET.VarToQDBISignedNum(PphCatAmt(4), 7, 2).ToCharArray
                            .PphMiscRfu_1 = QSSHPNET.VarToQDBISignedNum(PphMiscRfu(0), 7, 2).ToCharArray
                            .PphMiscRfu_2 = QSSHPNET.VarToQDBISignedNum(PphMiscRfu(1), 7, 2).ToCharArray
                            .PphRfu2_1 = QSSHPNET.VarToQDBISignedNum(PphRfu2(0), 7, 2).ToCharArray
                            ' PphRfu2 is written only in this branch. The Case Else buffer
                            ' receives no PphRfu2 members, so values set there never appear in
                            ' that layout.
                            .PphRfu2_2 = QSSHPNET.VarToQDBISignedNum(PphRfu2(1), 7, 2).ToCharArray

                            ' Return formatted string
                            ReturnString = .AsString
                        End With
                    Catch ex As Exception
                        ' Error occured creating QDBI formatted string 
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_HISTORY.  " _
                               & "message>" & ex.Message.ToString() _
                               & "<stacktrace>" & ex.StackTrace.ToString())
                        ' The original exception is not attached as InnerException; only its
                        ' message and stack trace text are copied into the new message. Callers
                        ' that catch by the original exception type will not see it and must catch
                        ' ApplicationException instead. The MsgBox above runs first, so the throw
                        ' waits until that box is closed.
                        Throw (New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_HISTORY.  " _
                                       & "message>" & ex.Message.ToString() _
                                       & "<stacktrace>" & ex.StackTrace.ToString()))
                    End Try

                ' Every format string other than QDBI lands here, including a blank or
                ' unrecognized one. This branch uses the COMP helpers and the sHPInt buffer.
                Case Else
                    ' This layout carries fields the QDBI layout lacks (PphSsn0, PphDiNo,
                    ' PphDiNo2, PphYrNo2) and omits PphRfu2. The SSN id here is a plain
                    ' two-character string rather than the three-character InflateString form.
                    Try
                        'convert data items to COMP formats 
                        With sHPInt
                            ' Convert from string to COMP formats
                            '   id
                            '   numeric
                            '   date
                            '   string

                            If Not PphDiSsn Is Nothing Then .PphDiSsn = QSSHPNET.VBStrToHPStr(PphDiSsn.PadRight(2), 2).ToCharArray Else .PphDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' A single-digit unsigned number with no decimals, filled before the
                            ' nine-digit PphSsn; the QDBI buffer has no such member.
                            .PphSsn0 = QSSHPNET.VarToHPUnsignedNum(PphSsn0, 1, 0).ToCharArray
                            .PphSsn = QSSHPNET.VarToHPUnsignedNum(PphSsn, 9, 0).ToCharArray
                            If Not PphDiNo Is Nothing Then .PphDiNo = QSSHPNET.VBStrToHPStr(PphDiNo.PadRight(2), 2).ToCharArray Else .PphDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' Here the year is a two-character text field with a blank fallback. A
                            ' four-character value in PphYrNo is passed in whole because PadRight
                            ' does not truncate. The QDBI branch instead sends the same field
                            ' through VBStrToQDBIYear at width 4.
                            If Not PphYrNo Is Nothing Then .PphYrNo = QSSHPNET.VBStrToHPStr(PphYrNo.PadRight(2), 2).ToCharArray Else .PphYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphDiNo2 Is Nothing Then .PphDiNo2 = QSSHPNET.VBStrToHPStr(PphDiNo2.PadRight(2), 2).ToCharArray Else .PphDiNo2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphYrNo2 Is Nothing Then .PphYrNo2 = QSSHPNET.VBStrToHPStr(PphYrNo2.PadRight(2), 2).ToCharArray Else .PphYrNo2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphQtNo Is Nothing Then .PphQtNo = QSSHPNET.VBStrToHPStr(PphQtNo.PadRight(2), 2).ToCharArray Else .PphQtNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            .PphWrNo = QSSHPNET.VarToHPUnsignedNum(PphWrNo, 8, 0).ToCharArray
                            ' Dates go through VBDateToCOMP, which takes no width or decimal
                            ' arguments, unlike the numeric helpers.
                            .PphDatePaid = QSSHPNET.VBDateToCOMP(PphDatePaid).ToCharArray
                            .PphDatePerStart = QSSHPNET.VBDateToCOMP(PphDatePerStart).ToCharArray
                            .PphDatePerEnd = QSSHPNET.VBDateToCOMP(PphDatePerEnd).ToCharArray
                            If Not PphPcNo Is Nothing Then .PphPcNo = QSSHPNET.VBStrToHPStr(PphPcNo.PadRight(2), 2).ToCharArray Else .PphPcNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphRsNo Is Nothing Then .PphRsNo = QSSHPNET.VBStrToHPStr(PphRsNo.PadRight(2), 2).ToCharArray Else .PphRsNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphBankTrType Is Nothing Then .PphBankTrType = QSSHPNET.VBStrToHPStr(PphBankTrType.PadRight(2), 2).ToCharArray Else .PphBankTrType = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphTaiTaxCc(0) Is Nothing Then .PphTaiTaxCc_1 = QSSHPNET.VBStrToHPStr(PphTaiTaxCc(0).PadRight(2), 2).ToCharArray Else .PphTaiTaxCc_1 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphTaiTaxCc(1) Is Nothing Then .PphTaiTaxCc_2 = QSSHPNET.VBStrToHPStr(PphTaiTaxCc(1).PadRight(2), 2).ToCharArray Else .PphTaiTaxCc_2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphTaiTaxCc(2) Is Nothing Then .PphTaiTaxCc_3 = QSSHPNET.VBStrToHPStr(PphTaiTaxCc(2).PadRight(2), 2).ToCharArray Else .PphTaiTaxCc_3 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphTaiTaxCc(3) Is Nothing Then .PphTaiTaxCc_4 = QSSHPNET.VBStrToHPStr(PphTaiTaxCc(3).PadRight(2), 2).ToCharArray Else .PphTaiTaxCc_4 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphTaiTaxCc(4) Is Nothing Then .PphTaiTaxCc_5 = QSSHPNET.VBStrToHPStr(PphTaiTaxCc(4).PadRight(2), 2).ToCharArray Else .PphTaiTaxCc_5 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphWrType Is Nothing Then .PphWrType = QSSHPNET.VBStrToHPStr(PphWrType.PadRight(1), 1).ToCharArray Else .PphWrType = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Not PphWrFlag Is Nothing Then .PphWrFlag = QSSHPNET.VBStrToHPStr(PphWrFlag.PadRight(1), 1).ToCharArray Else .PphWrFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            .PphAuditDate = QSSHPNET.VBDateToCOMP(PphAuditDate).ToCharArray
                            ' Audit times use VarToCOMP with 8 and 0. This differs from the
                            ' VarToCOMP3 used for amounts and from the unsigned-number helper used
                            ' in the QDBI branch.
                            .PphAuditTime = QSSHPNET.VarToCOMP(PphAuditTime, 8, 0).ToCharArray
                            ' Only four characters are requested for the audit id here, against
                            ' eight in the QDBI branch. A longer id reaches the helper unpadded
                            ' and untrimmed.
                            If Not PphAuditId Is Nothing Then .PphAuditId = QSSHPNET.VBStrToHPStr(PphAuditId.PadRight(4), 4).ToCharArray Else .PphAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            If Not PphAuditSource Is Nothing Then .PphAuditSource = QSSHPNET.VBStrToHPStr(PphAuditSource.PadRight(2), 2).ToCharArray Else .PphAuditSource = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            .PphAuditDateChg = QSSHPNET.VBDateToCOMP(PphAuditDateChg).ToCharArray
                            .PphAuditTimeChg = QSSHPNET.VarToCOMP(PphAuditTimeChg, 8, 0).ToCharArray
                            If Not PphAuditIdChg Is Nothing Then .PphAuditIdChg = QSSHPNET.VBStrToHPStr(PphAuditIdChg.PadRight(4), 4).ToCharArray Else .PphAuditIdChg = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            If Not PphAuditSourceChg Is Nothing Then .PphAuditSourceChg = QSSHPNET.VBStrToHPStr(PphAuditSourceChg.PadRight(2), 2).ToCharArray Else .PphAuditSourceChg = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphPayLoc Is Nothing Then .PphPayLoc = QSSHPNET.VBStrToHPStr(PphPayLoc.PadRight(4), 4).ToCharArray Else .PphPayLoc = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            If Not PphTaxCalcType Is Nothing Then .PphTaxCalcType = QSSHPNET.VBStrToHPStr(PphTaxCalcType.PadRight(1), 1).ToCharArray Else .PphTaxCalcType = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Not PphAnnTaxFactor Is Nothing Then .PphAnnTaxFactor = QSSHPNET.VBStrToHPStr(PphAnnTaxFactor.PadRight(2), 2).ToCharArray Else .PphAnnTaxFactor = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Not PphFiller Is Nothing Then .PphFiller = QSSHPNET.VBStrToHPStr(PphFiller.PadRight(3), 3).ToCharArray Else .PphFiller = QSSHPNET.VBStrToHPStr(Space(3), 3).ToCharArray
                            ' Amounts use VarToCOMP3 with arguments 5 and 2 throughout this
                            ' branch. How a value that does not fit is handled is left to the
                            ' helper, and any exception it raises goes to the Catch below.
                            .PphRegGross = QSSHPNET.VarToCOMP3(PphRegGross, 5, 2).ToCharArray
                            .PphFedGross = QSSHPNET.VarToCOMP3(PphFedGross, 5, 2).ToCharArray
                            .PphCetaGross = QSSHPNET.VarToCOMP3(PphCetaGross, 5, 2).ToCharArray
                            .PphExemGross = QSSHPNET.VarToCOMP3(PphExemGross, 5, 2).ToCharArray
                            .PphCarGross = QSSHPNET.VarToCOMP3(PphCarGross, 5, 2).ToCharArray
                            .PphImputedGross_1 = QSSHPNET.VarToCOMP3(PphImputedGross(0), 5, 2).ToCharArray
                            .PphImputedGross_2 = QSSHPNET.VarToCOMP3(PphImputedGross(1), 5, 2).ToCharArray
                            .PphImputedGross_3 = QSSHPNET.VarToCOMP3(PphImputedGross(2), 5, 2).ToCharArray
                            .PphImputedGross_4 = QSSHPNET.VarToCOMP3(PphImputedGross(3), 5, 2).ToCharArray
                            .PphImputedGross_5 = QSSHPNET.VarToCOMP3(PphImputedGross(4), 5, 2).ToCharArray
                            .PphTaiGross_1 = QSSHPNET.VarToCOMP3(PphTaiGross(0), 5, 2).ToCharArray
                            .PphTaiGross_2 = QSSHPNET.VarToCOMP3(PphTaiGross(1), 5, 2).ToCharArray
                            .PphTaiGross_3 = QSSHPNET.VarToCOMP3(PphTaiGross(2), 5, 2).ToCharArray
                            .PphTaiGross_4 = QSSHPNET.VarToCOMP3(PphTaiGross(3), 5, 2).ToCharArray
                            .PphTaiGross_5 = QSSHPNET.VarToCOMP3(PphTaiGross(4), 5, 2).ToCharArray
                            .PphTsa_1 = QSSHPNET.VarToCOMP3(PphTsa(0), 5, 2).ToCharArray
                            .PphTsa_2 = QSSHPNET.VarToCOMP3(PphTsa(1), 5, 2).ToCharArray
                            .PphTsa_3 = QSSHPNET.VarToCOMP3(PphTsa(2), 5, 2).ToCharArray
                            .PphTsa_4 = QSSHPNET.VarToCOMP3(PphTsa(3), 5, 2).ToCharArray
                            .PphTsa_5 = QSSHPNET.VarToCOMP3(PphTsa(4), 5, 2).ToCharArray
                            .PphDefComp = QSSHPNET.VarToCOMP3(PphDefComp, 5, 2).ToCharArray
                            .PphNtxGross_1 = QSSHPNET.VarToCOMP3(PphNtxGross(0), 5, 2).ToCharArray
                            .PphNtxGross_2 = QSSHPNET.VarToCOMP3(PphNtxGross(1), 5, 2).ToCharArray
                            .PphNtxGross_3 = QSSHPNET.VarToCOMP3(PphNtxGross(2), 5, 2).ToCharArray
                            .PphNtxGross_4 = QSSHPNET.VarToCOMP3(PphNtxGross(3), 5, 2).ToCharArray
                            .PphNtxGross_5 = QSSHPNET.VarToCOMP3(PphNtxGross(4), 5, 2).ToCharArray
                            .PphTaiTax_1 = QSSHPNET.VarToCOMP3(PphTaiTax(0), 5, 2).ToCharArray
                            .PphTaiTax_2 = QSSHPNET.VarToCOMP3(PphTaiTax(1), 5, 2).ToCharArray
                            .PphTaiTax_3 = QSSHPNET.VarToCOMP3(PphTaiTax(2), 5, 2).ToCharArray
                            .PphTaiTax_4 = QSSHPNET.VarToCOMP3(PphTaiTax(3), 5, 2).ToCharArray
                            .PphTaiTax_5 = QSSHPNET.VarToCOMP3(PphTaiTax(4), 5, 2).ToCharArray
                            .PphFicaGross = QSSHPNET.VarToCOMP3(PphFicaGross, 5, 2).ToCharArray
                            .PphFica = QSSHPNET.VarToCOMP3(PphFica, 5, 2).ToCharArray
                            .PphMedicareGross = QSSHPNET.VarToCOMP3(PphMedicareGross, 5, 2).ToCharArray
                            .PphMedicare = QSSHPNET.VarToCOMP3(PphMedicare, 5, 2).ToCharArray
                            .PphSurvBen = QSSHPNET.VarToCOMP3(PphSurvBen, 5, 2).ToCharArray
                            .PphSdiGross = QSSHPNET.VarToCOMP3(PphSdiGross, 5, 2).ToCharArray
                            .PphSdi = QSSHPNET.VarToCOMP3(PphSdi, 5, 2).ToCharArray
                            .PphSuiGross = QSSHPNET.VarToCOMP3(PphSuiGross, 5, 2).ToCharArray
                            .PphSui = QSSHPNET.VarToCOMP3(PphSui, 5, 2).ToCharArray
                            .PphRetSPaid_1 = QSSHPNET.VarToCOMP3(PphRetSPaid(0), 5, 2).ToCharArray
                            .PphRetSPaid_2 = QSSHPNET.VarToCOMP3(PphRetSPaid(1), 5, 2).ToCharArray
                            .PphRetSPaid_3 = QSSHPNET.VarToCOMP3(PphRetSPaid(2), 5, 2).ToCharArray
                            .PphDed = QSSHPNET.VarToCOMP3(PphDed, 5, 2).ToCharArray
                            .PphEic = QSSHPNET.VarToCOMP3(PphEic, 5, 2).ToCharArray
                            .PphNetPay = QSSHPNET.VarToCOMP3(PphNetPay, 5, 2).ToCharArray
                            .PphRetSTs_1 = QSSHPNET.VarToCOMP3(PphRetSTs(0), 5, 2).ToCharArray
                            .PphRetSTs_2 = QSSHPNET.VarToCOMP3(PphRetSTs(1), 5, 2).ToCharArray
                            .PphRetSTs_3 = QSSHPNET.VarToCOMP3(PphRetSTs(2), 5, 2).ToCharArray
                            .PphRetSEmpr_1 = QSSHPNET.VarToCOMP3(PphRetSEmpr(0), 5, 2).ToCharArray
                            .PphRetSEmpr_2 = QSSHPNET.VarToCOMP3(PphRetSEmpr(1), 5, 2).ToCharArray
                            .PphRetSEmpr_3 = QSSHPNET.VarToCOMP3(PphRetSEmpr(2), 5, 2).ToCharArray
                            .PphFicaEmpr = QSSHPNET.VarToCOMP3(PphFicaEmpr, 5, 2).ToCharArray
                            .PphMediEmpr = QSSHPNET.VarToCOMP3(PphMediEmpr, 5, 2).ToCharArray
                            .PphRfu_1 = QSSHPNET.VarToCOMP3(PphRfu(0), 5, 2).ToCharArray
                            .PphRfu_2 = QSSHPNET.VarToCOMP3(PphRfu(1), 5, 2).ToCharArray
                            .PphRfu_3 = QSSHPNET.VarToCOMP3(PphRfu(2), 5, 2).ToCharArray
                            .PphCatAmt_1 = QSSHPNET.VarToCOMP3(PphCatAmt(0), 5, 2).ToCharArray
                            .PphCatAmt_2 = QSSHPNET.VarToCOMP3(PphCatAmt(1), 5, 2).ToCharArray
                            .PphCatAmt_3 = QSSHPNET.VarToCOMP3(PphCatAmt(2), 5, 2).ToCharArray
                            .PphCatAmt_4 = QSSHPNET.VarToCOMP3(PphCatAmt(3), 5, 2).ToCharArray
                            .PphCatAmt_5 = QSSHPNET.VarToCOMP3(PphCatAmt(4), 5, 2).ToCharArray
                            .PphMiscRfu_1 = QSSHPNET.VarToCOMP3(PphMiscRfu(0), 5, 2).ToCharArray
                            ' This is the last member filled. The array sizes required match the
                            ' QDBI branch, except that PphRfu2 is never read, so a short or
                            ' missing PphRfu2 array does not fail here.
                            .PphMiscRfu_2 = QSSHPNET.VarToCOMP3(PphMiscRfu(1), 5, 2).ToCharArray


                            ' Return formatted string
                            ReturnString = .AsString
                        End With
                    Catch ex As Exception
                        ' Error occured creating COMP formatted string 
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_HISTORY.  " _
                               & "message>" & ex.Message.ToString() _
                               & "<stacktrace>" & ex.StackTrace.ToString())
                        ' Same handling as the QDBI Catch with identical text, so the message does
                        ' not say which layout was being built when the error occurred.
                        Throw (New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_HISTORY.  " _
                                       & "message>" & ex.Message.ToString() _
                                       & "<stacktrace>" & ex.StackTrace.ToString()))
                    End Try

            End Select

            ' Reached only after a branch assigned ReturnString; any failure leaves the method
            ' through a Throw instead.
            Return ReturnString
        End Function

#End Region

#End Region

    End Structure
#End Region

#End Region



End Class
