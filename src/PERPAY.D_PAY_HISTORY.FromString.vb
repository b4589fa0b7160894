' Decodes one pay-history record from a raw string into a D_PAY_HISTORY, choosing between two
' record layouts by the format name passed in. The string is first parsed by a layout structure's
' own FromString into sQDBIInt or sHPInt. Each field of that layout is then converted by a helper
' and copied into a new D_PAY_HISTORY, which is returned. Text, whole-number, date and amount
' fields each go through their own helper, and the two branches use different helpers for dates,
' audit times and amounts. Any failure while parsing or converting is shown in a message box and
' then rethrown as an ApplicationException. Option Strict Off lets the helper results be assigned
' to the fields through implicit conversions where their types differ.
Option Strict Off
Imports LorroZo.TELTANORNetBase.QSSHPNET
Partial Public Class PERPAY

    Partial Public Structure D_PAY_HISTORY
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds and returns a new record from str. Besides the returned value, the only state it
        ''' writes is sQDBIInt or sHPInt, whichever layout the chosen branch reassigns.
        ''' DataFormatString only selects the branch, and str must suit the layout of that branch,
        ''' because every field below is read from the parsed layout and none from str directly.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PAY_HISTORY
            ' The layout parse and every conversion run inside this Try. A bad layout, a failed
            ' cast or an overflowing number therefore reaches the caller as an
            ' ApplicationException rather than as its original exception type.
            Try
                ' The record is filled in a local value that reaches the Return only after every
                ' field of the chosen branch has converted, so a failure part way through never
                ' hands back a half-filled record. Indexes up to 4 are written into its arrays
                ' below. The constructor called with Nothing must therefore leave those arrays
                ' allocated with at least that many elements, or the first indexed assignment
                ' fails into the Catch.
                Dim tD_PAY_HISTORY As New D_PAY_HISTORY(Nothing)
                ' Case and surrounding spaces are ignored. For example, " qdbi " becomes " QDBI "
                ' after UCase and "QDBI" after Trim, and takes this branch. Any other value, such
                ' as "QDBI2", falls through to the HP layout.
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    ' sQDBIInt is reassigned from its own FromString result before any field is
                    ' read, so every value below comes from str and nothing carries over from an
                    ' earlier call. If that result is not a QDBIStruct, the CType throws and the
                    ' Catch takes over.
                    sQDBIInt = CType(sQDBIInt.FromString(str), QDBIStruct)
                    tD_PAY_HISTORY.PphDiSsn = DeflateString(sQDBIInt.PphDiSsn, 2, "0", True)

                    ' The decoded number is cast to Integer. A value above 2,147,483,647 makes
                    ' CType throw an overflow, which ends in the Catch like any other conversion
                    ' failure.
                    tD_PAY_HISTORY.PphSsn = CType(HPUnsignedNumToVar(sQDBIInt.PphSsn, 0), Integer)
                    tD_PAY_HISTORY.PphDiNo = DeflateString(sQDBIInt.PphDiSsn, 2, "0", True)

                    ' Years in this layout go through QDBIYearToVBStr, while the HP branch copies
                    ' its year fields as plain text with HPStrToVBStr.
                    tD_PAY_HISTORY.PphYrNo = QDBIYearToVBStr(sQDBIInt.PphYrNo)

                    tD_PAY_HISTORY.PphDiNo2 = DeflateString(sQDBIInt.PphDiSsn, 2, "0", True)

                    tD_PAY_HISTORY.PphYrNo2 = QDBIYearToVBStr(sQDBIInt.PphYrNo)

                    ' Plain text fields use HPStrToVBStr in both branches, so text is handled the
                    ' same way whichever layout was parsed.
                    tD_PAY_HISTORY.PphQtNo = HPStrToVBStr(sQDBIInt.PphQtNo)

                    tD_PAY_HISTORY.PphWrNo = CType(HPUnsignedNumToVar(sQDBIInt.PphWrNo, 0), Integer)

                    ' Dates in this layout are decoded from unsigned numbers by
                    ' HPUnsignedNumToVBDate. The HP branch decodes the same target fields with
                    ' COMPToVBDate instead, so a date field moved between layouts needs the other
                    ' helper.
                    tD_PAY_HISTORY.PphDatePaid = HPUnsignedNumToVBDate(sQDBIInt.PphDatePaid)

                    tD_PAY_HISTORY.PphDatePerStart = HPUnsignedNumToVBDate(sQDBIInt.PphDatePerStart)

                    tD_PAY_HISTORY.PphDatePerEnd = HPUnsignedNumToVBDate(sQDBIInt.PphDatePerEnd)

                    tD_PAY_HISTORY.PphPcNo = HPStrToVBStr(sQDBIInt.PphPcNo)

                    tD_PAY_HISTORY.PphRsNo = HPStrToVBStr(sQDBIInt.PphRsNo)

                    tD_PAY_HISTORY.PphBankTrType = HPStrToVBStr(sQDBIInt.PphBankTrType)

                    ' The layout holds repeating groups as separate fields with suffixes _1 to _5,
                    ' and the record holds them as zero-based arrays. Suffix _n therefore goes to
                    ' index n - 1; for example, PphTaiTaxCc_3 fills PphTaiTaxCc(2).
                    tD_PAY_HISTORY.PphTaiTaxCc(0) = HPStrToVBStr(sQDBIInt.PphTaiTaxCc_1)
                    tD_PAY_HISTORY.PphTaiTaxCc(1) = HPStrToVBStr(sQDBIInt.PphTaiTaxCc_2)
                    tD_PAY_HISTORY.PphTaiTaxCc(2) = HPStrToVBStr(sQDBIInt.PphTaiTaxCc_3)
                    tD_PAY_HISTORY.PphTaiTaxCc(3) = HPStrToVBStr(sQDBIInt.PphTaiTaxCc_4)
                    tD_PAY_HISTORY.PphTaiTaxCc(4) = HPStrToVBStr(sQDBIInt.PphTaiTaxCc_5)

                    tD_PAY_HISTORY.PphWrType = HPStrToVBStr(sQDBIInt.PphWrType)

                    tD_PAY_HISTORY.PphWrFlag = HPStrToVBStr(sQDBIInt.PphWrFlag)

                    tD_PAY_HISTORY.PphAuditDate = HPUnsignedNumToVBDate(sQDBIInt.PphAuditDate)

                    ' Audit times here are unsigned numbers cast to Integer in the same way as
                    ' PphSsn, while the HP branch reads them with COMPToVar. Both paths throw on a
                    ' value outside the Integer range.
                    tD_PAY_HISTORY.PphAuditTime = CType(HPUnsignedNumToVar(sQDBIInt.PphAuditTime, 0), Integer)

                    tD_PAY_HISTORY.PphAuditId = HPStrToVBStr(sQDBIInt.PphAuditId)

                    tD_PAY_HISTORY.PphAuditSource = HPStrToVBStr(sQDBIInt.PphAuditSource)

                    ' The change-audit date and time follow the same helpers as the creation audit
                    ' fields just above.
                    tD_PAY_HISTORY.PphAuditDateChg = HPUnsignedNumToVBDate(sQDBIInt.PphAuditDateChg)

                    tD_PAY_HISTORY.PphAuditTimeChg = CType(HPUnsignedNumToVar(sQDBIInt.PphAuditTimeChg, 0), Integer)

                    tD_PAY_HISTORY.PphAuditIdChg = HPStrToVBStr(sQDBIInt.PphAuditIdChg)

                    tD_PAY_HISTORY.PphAuditSourceChg = HPStrToVBStr(sQDBIInt.PphAuditSourceChg)

                    tD_PAY_HISTORY.PphPayLoc = HPStrToVBStr(sQDBIInt.PphPayLoc)

                    tD_PAY_HISTORY.PphTaxCalcType = HPStrToVBStr(sQDBIInt.PphTaxCalcType)
                    tD_PAY_HISTORY.PphAnnTaxFactor = HPStrToVBStr(sQDBIInt.PphAnnTaxFactor)
                    tD_PAY_HISTORY.PphFiller = HPStrToVBStr(sQDBIInt.PphFiller)
                    ' Every amount in this layout from here on is decoded by QDBISignedNumToVar
                    ' with the same second argument, 2. A field stored any other way would need
                    ' its own call rather than a copy of this line.
                    tD_PAY_HISTORY.PphRegGross = QDBISignedNumToVar(sQDBIInt.PphRegGross, 2)
                    tD_PAY_HISTORY.PphFedGross = QDBISignedNumToVar(sQDBIInt.PphFedGross, 2)
                    tD_PAY_HISTORY.PphCetaGross = QDBISignedNumToVar(sQDBIInt.PphCetaGross, 2)
                    tD_PAY_HISTORY.PphExemGross = QDBISignedNumToVar(sQDBIInt.PphExemGross, 2)
                    tD_PAY_HISTORY.PphCarGross = QDBISignedNumToVar(sQDBIInt.PphCarGross, 2)
                    ' These groups use the same _n to index n - 1 mapping as the tax codes. They
                    ' have five, three or two entries, and only those indexes are written.
                    tD_PAY_HISTORY.PphImputedGross(0) = QDBISignedNumToVar(sQDBIInt.PphImputedGross_1, 2)
                    tD_PAY_HISTORY.PphImputedGross(1) = QDBISignedNumToVar(sQDBIInt.PphImputedGross_2, 2)
                    tD_PAY_HISTORY.PphImputedGross(2) = QDBISignedNumToVar(sQDBIInt.PphImputedGross_3, 2)
                    tD_PAY_HISTORY.PphImputedGross(3) = QDBISignedNumToVar(sQDBIInt.PphImputedGross_4, 2)
                    tD_PAY_HISTORY.PphImputedGross(4) = QDBISignedNumToVar(sQDBIInt.PphImputedGross_5, 2)
                    tD_PAY_HISTORY.PphTaiGross(0) = QDBISignedNumToVar(sQDBIInt.PphTaiGross_1, 2)
                    tD_PAY_HISTORY.PphTaiGross(1) = QDBISignedNumToVar(sQDBIInt.PphTaiGross_2, 2)
                    tD_PAY_HISTORY.PphTaiGross(2) = QDBISignedNumToVar(sQDBIInt.PphTaiGross_3, 2)
                    tD_PAY_HISTORY.PphTaiGross(3) = QDBISignedNumToVar(sQDBIInt.PphTaiGross_4, 2)
                    tD_PAY_HISTORY.PphTaiGross(4) = QDBISignedNumToVar(sQDBIInt.PphTaiGross_5, 2)
                    tD_PAY_HISTORY.PphTsa(0) = QDBISignedNumToVar(sQDBIInt.PphTsa_1, 2)
                    tD_PAY_HISTORY.PphTsa(1) = QDBISignedNumToVar(sQDBIInt.PphTsa_2, 2)
                    tD_PAY_HISTORY.PphTsa(2) = QDBISignedNumToVar(sQDBIInt.PphTsa_3, 2)
                    tD_PAY_HISTORY.PphTsa(3) = QDBISignedNumToVar(sQDBIInt.PphTsa_4, 2)
                    tD_PAY_HISTORY.PphTsa(4) = QDBISignedNumToVar(sQDBIInt.PphTsa_5, 2)
                    tD_PAY_HISTORY.PphDefComp = QDBISignedNumToVar(sQDBIInt.PphDefComp, 2)
                    tD_PAY_HISTORY.PphNtxGross(0) = QDBISignedNumToVar(sQDBIInt.PphNtxGross_1, 2)
                    tD_PAY_HISTORY.PphNtxGross(1) = QDBISignedNumToVar(sQDBIInt.PphNtxGross_2, 2)
                    tD_PAY_HISTORY.PphNtxGross(2) = QDBISignedNumToVar(sQDBIInt.PphNtxGross_3, 2)
                    tD_PAY_HISTORY.PphNtxGross(3) = QDBISignedNumToVar(sQDBIInt.PphNtxGross_4, 2)
                    tD_PAY_HISTORY.PphNtxGross(4) = QDBISignedNumToVar(sQDBIInt.PphNtxGross_5, 2)
                    tD_PAY_HISTORY.PphTaiTax(0) = QDBISignedNumToVar(sQDBIInt.PphTaiTax_1, 2)
                    tD_PAY_HISTORY.PphTaiTax(1) = QDBISignedNumToVar(sQDBIInt.PphTaiTax_2, 2)
                    tD_PAY_HISTORY.PphTaiTax(2) = QDBISignedNumToVar(sQDBIInt.PphTaiTax_3, 2)
                    tD_PAY_HISTORY.PphTaiTax(3) = QDBISignedNumToVar(sQDBIInt.PphTaiTax_4, 2)
                    tD_PAY_HISTORY.PphTaiTax(4) = QDBISignedNumToVar(sQDBIInt.PphTaiTax_5, 2)
                    tD_PAY_HISTORY.PphFicaGross = QDBISignedNumToVar(sQDBIInt.PphFicaGross, 2)
                    tD_PAY_HISTORY.PphFica = QDBISignedNumToVar(sQDBIInt.PphFica, 2)
                    tD_PAY_HISTORY.PphMedicareGross = QDBISignedNumToVar(sQDBIInt.PphMedicareGross, 2)
                    tD_PAY_HISTORY.PphMedicare = QDBISignedNumToVar(sQDBIInt.PphMedicare, 2)
                    tD_PAY_HISTORY.PphSurvBen = QDBISignedNumToVar(sQDBIInt.PphSurvBen, 2)
                    tD_PAY_HISTORY.PphSdiGross = QDBISignedNumToVar(sQDBIInt.PphSdiGross, 2)
                    tD_PAY_HISTORY.PphSdi = QDBISignedNumToVar(sQDBIInt.PphSdi, 2)
                    tD_PAY_HISTORY.PphSuiGross = QDBISignedNumToVar(sQDBIInt.PphSuiGross, 2)
                    tD_PAY_HISTORY.PphSui = QDBISignedNumToVar(sQDBIInt.PphSui, 2)
                    ' The three-entry groups PphRetSPaid, PphRetSTs, PphRetSEmpr and PphRfu write
                    ' only indexes 0 to 2. Any higher indexes the constructor allocates keep the
                    ' values the constructor gave them.
                    tD_PAY_HISTORY.PphRetSPaid(0) = QDBISignedNumToVar(sQDBIInt.PphRetSPaid_1, 2)
                    tD_PAY_HISTORY.PphRetSPaid(1) = QDBISignedNumToVar(sQDBIInt.PphRetSPaid_2, 2)
                    tD_PAY_HISTORY.PphRetSPaid(2) = QDBISignedNumToVar(sQDBIInt.PphRetSPaid_3, 2)
                    tD_PAY_HISTORY.PphDed = QDBISignedNumToVar(sQDBIInt.PphDed, 2)
                    tD_PAY_HISTORY.PphEic = QDBISignedNumToVar(sQDBIInt.PphEic, 2)
                    tD_PAY_HISTORY.PphNetPay = QDBISignedNumToVar(sQDBIInt.PphNetPay, 2)
                    tD_PAY_HISTORY.PphRetSTs(0) = QDBISignedNumToVar(sQDBIInt.PphRetSTs_1, 2)
                    tD_PAY_HISTORY.PphRetSTs(1) = QDBISignedNumToVar(sQDBIInt.PphRetSTs_2, 2)
                    tD_PAY_HISTORY.PphRetSTs(2) = QDBISignedNumToVar(sQDBIInt.PphRetSTs_3, 2)
                    tD_PAY_HISTORY.PphRetSEmpr(0) = QDBISignedNumToVar(sQDBIInt.PphRetSEmpr_1, 2)
                    tD_PAY_HISTORY.PphRetSEmpr(1) = QDBISignedNumToVar(sQDBIInt.PphRetSEmpr_2, 2)
                    tD_PAY_HISTORY.PphRetSEmpr(2) = QDBISignedNumToVar(sQDBIInt.PphRetSEmpr_3, 2)
                    tD_PAY_HISTORY.PphFicaEmpr = QDBISignedNumToVar(sQDBIInt.PphFicaEmpr, 2)
                    tD_PAY_HISTORY.PphMediEmpr = QDBISignedNumToVar(sQDBIInt.PphMediEmpr, 2)
                    tD_PAY_HISTORY.PphRfu(0) = QDBISignedNumToVar(sQDBIInt.PphRfu_1, 2)
                    tD_PAY_HISTORY.PphRfu(1) = QDBISignedNumToVar(sQDBIInt.PphRfu_2, 2)
                    tD_PAY_HISTORY.PphRfu(2) = QDBISignedNumToVar(sQDBIInt.PphRfu_3, 2)
                    tD_PAY_HISTORY.PphCatAmt(0) = QDBISignedNumToVar(sQDBIInt.PphCatAmt_1, 2)
                    tD_PAY_HISTORY.PphCatAmt(1) = QDBISignedNumToVar(sQDBIInt.PphCatAmt_2, 2)
                    tD_PAY_HISTORY.PphCatAmt(2) = QDBISignedNumToVar(sQDBIInt.PphCatAmt_3, 2)
                    tD_PAY_HISTORY.PphCatAmt(3) = QDBISignedNumToVar(sQDBIInt.PphCatAmt_4, 2)
                    tD_PAY_HISTORY.PphCatAmt(4) = QDBISignedNumToVar(sQDBIInt.PphCatAmt_5, 2)
                    tD_PAY_HISTORY.PphMiscRfu(0) = QDBISignedNumToVar(sQDBIInt.PphMiscRfu_1, 2)
                    tD_PAY_HISTORY.PphMiscRfu(1) = QDBISignedNumToVar(sQDBIInt.PphMiscRfu_2, 2)
                    tD_PAY_HISTORY.PphRfu2(0) = QDBISignedNumToVar(sQDBIInt.PphRfu2_1, 2)
                    tD_PAY_HISTORY.PphRfu2(1) = QDBISignedNumToVar(sQDBIInt.PphRfu2_2, 2)
                Else
                    ' The HP layout is parsed into the sHPInt field of this structure and
                    ' overwrites any earlier contents. If the result is not an HPStruct, the
                    ' cast throws and the Catch below handles it.
                    sHPInt = CType(sHPInt.FromString(str), HPStruct)
                    ' In the HP layout each identifier field is copied as plain text from a source
                    ' field of the same name, whereas the QDBI branch passes its identifier values
                    ' through DeflateString.
                    tD_PAY_HISTORY.PphDiSsn = HPStrToVBStr(sHPInt.PphDiSsn)

                    ' PphSsn0 is decoded like PphSsn below: an unsigned number cast to Integer,
                    ' which overflows above 2,147,483,647.
                    tD_PAY_HISTORY.PphSsn0 = CType(HPUnsignedNumToVar(sHPInt.PphSsn0, 0), Integer)

                    tD_PAY_HISTORY.PphSsn = CType(HPUnsignedNumToVar(sHPInt.PphSsn, 0), Integer)

                    tD_PAY_HISTORY.PphDiNo = HPStrToVBStr(sHPInt.PphDiNo)

                    ' The year fields are copied as text here, so they keep whatever characters
                    ' HPStrToVBStr returns for them, with no year conversion applied.
                    tD_PAY_HISTORY.PphYrNo = HPStrToVBStr(sHPInt.PphYrNo)

                    tD_PAY_HISTORY.PphDiNo2 = HPStrToVBStr(sHPInt.PphDiNo2)

                    tD_PAY_HISTORY.PphYrNo2 = HPStrToVBStr(sHPInt.PphYrNo2)

                    tD_PAY_HISTORY.PphQtNo = HPStrToVBStr(sHPInt.PphQtNo)

                    tD_PAY_HISTORY.PphWrNo = CType(HPUnsignedNumToVar(sHPInt.PphWrNo, 0), Integer)

                    ' Dates in this layout are COMP (binary) fields decoded by COMPToVBDate. The
                    ' same helper decodes the audit dates further down.
                    tD_PAY_HISTORY.PphDatePaid = COMPToVBDate(sHPInt.PphDatePaid)

                    tD_PAY_HISTORY.PphDatePerStart = COMPToVBDate(sHPInt.PphDatePerStart)

                    tD_PAY_HISTORY.PphDatePerEnd = COMPToVBDate(sHPInt.PphDatePerEnd)

                    tD_PAY_HISTORY.PphPcNo = HPStrToVBStr(sHPInt.PphPcNo)

                    tD_PAY_HISTORY.PphRsNo = HPStrToVBStr(sHPInt.PphRsNo)

                    tD_PAY_HISTORY.PphBankTrType = HPStrToVBStr(sHPInt.PphBankTrType)

                    ' The repeating tax codes follow the same mapping as in the QDBI branch:
                    ' PphTaiTaxCc_1 to _5 fill indexes 0 to 4.
                    tD_PAY_HISTORY.PphTaiTaxCc(0) = HPStrToVBStr(sHPInt.PphTaiTaxCc_1)
                    tD_PAY_HISTORY.PphTaiTaxCc(1) = HPStrToVBStr(sHPInt.PphTaiTaxCc_2)
                    tD_PAY_HISTORY.PphTaiTaxCc(2) = HPStrToVBStr(sHPInt.PphTaiTaxCc_3)
                    tD_PAY_HISTORY.PphTaiTaxCc(3) = HPStrToVBStr(sHPInt.PphTaiTaxCc_4)
                    tD_PAY_HISTORY.PphTaiTaxCc(4) = HPStrToVBStr(sHPInt.PphTaiTaxCc_5)

                    tD_PAY_HISTORY.PphWrType = HPStrToVBStr(sHPInt.PphWrType)

                    tD_PAY_HISTORY.PphWrFlag = HPStrToVBStr(sHPInt.PphWrFlag)

                    tD_PAY_HISTORY.PphAuditDate = COMPToVBDate(sHPInt.PphAuditDate)

                    ' Audit times in this layout go through COMPToVar, with the same second
                    ' argument 0 used for whole numbers elsewhere. The result is then cast to
                    ' Integer, so an out-of-range time throws here and lands in the Catch.
                    tD_PAY_HISTORY.PphAuditTime = CType(COMPToVar(sHPInt.PphAuditTime, 0), Integer)

                    tD_PAY_HISTORY.PphAuditId = HPStrToVBStr(sHPInt.PphAuditId)

                    tD_PAY_HISTORY.PphAuditSource = HPStrToVBStr(sHPInt.PphAuditSource)

                    tD_PAY_HISTORY.PphAuditDateChg = COMPToVBDate(sHPInt.PphAuditDateChg)

                    tD_PAY_HISTORY.PphAuditTimeChg = CType(COMPToVar(sHPInt.PphAuditTimeChg, 0), Integer)

                    tD_PAY_HISTORY.PphAuditIdChg = HPStrToVBStr(sHPInt.PphAuditIdChg)

                    tD_PAY_HISTORY.PphAuditSourceChg = HPStrToVBStr(sHPInt.PphAuditSourceChg)

                    tD_PAY_HISTORY.PphPayLoc = HPStrToVBStr(sHPInt.PphPayLoc)

                    tD_PAY_HISTORY.PphTaxCalcType = HPStrToVBStr(sHPInt.PphTaxCalcType)
                    tD_PAY_HISTORY.PphAnnTaxFactor = HPStrToVBStr(sHPInt.PphAnnTaxFactor)
                    tD_PAY_HISTORY.PphFiller = HPStrToVBStr(sHPInt.PphFiller)
                    ' Amounts in this layout are COMP-3 (packed decimal) fields, and each one is
                    ' passed the same arguments, 5 and 2. A field of another size would need its
                    ' own arguments rather than a copy of this line.
                    tD_PAY_HISTORY.PphRegGross = COMP3ToVar(sHPInt.PphRegGross, 5, 2)
                    tD_PAY_HISTORY.PphFedGross = COMP3ToVar(sHPInt.PphFedGross, 5, 2)
                    tD_PAY_HISTORY.PphCetaGross = COMP3ToVar(sHPInt.PphCetaGross, 5, 2)
                    tD_PAY_HISTORY.PphExemGross = COMP3ToVar(sHPInt.PphExemGross, 5, 2)
                    tD_PAY_HISTORY.PphCarGross = COMP3ToVar(sHPInt.PphCarGross, 5, 2)
                    ' The amount groups map suffix _n to index n - 1 exactly as in the QDBI
                    ' branch, so code reading these arrays sees the same positions whichever
                    ' layout supplied them.
                    tD_PAY_HISTORY.PphImputedGross(0) = COMP3ToVar(sHPInt.PphImputedGross_1, 5, 2)
                    tD_PAY_HISTORY.PphImputedGross(1) = COMP3ToVar(sHPInt.PphImputedGross_2, 5, 2)
                    tD_PAY_HISTORY.PphImputedGross(2) = COMP3ToVar(sHPInt.PphImputedGross_3, 5, 2)
                    tD_PAY_HISTORY.PphImputedGross(3) = COMP3ToVar(sHPInt.PphImputedGross_4, 5, 2)
                    tD_PAY_HISTORY.PphImputedGross(4) = COMP3ToVar(sHPInt.PphImputedGross_5, 5, 2)
                    tD_PAY_HISTORY.PphTaiGross(0) = COMP3ToVar(sHPInt.PphTaiGross_1, 5, 2)
                    tD_PAY_HISTORY.PphTaiGross(1) = COMP3ToVar(sHPInt.PphTaiGross_2, 5, 2)
                    tD_PAY_HISTORY.PphTaiGross(2) = COMP3ToVar(sHPInt.PphTaiGross_3, 5, 2)
                    tD_PAY_HISTORY.PphTaiGross(3) = COMP3ToVar(sHPInt.PphTaiGross_4, 5, 2)
                    tD_PAY_HISTORY.PphTaiGross(4) = COMP3ToVar(sHPInt.PphTaiGross_5, 5, 2)
                    tD_PAY_HISTORY.PphTsa(0) = COMP3ToVar(sHPInt.PphTsa_1, 5, 2)
                    tD_PAY_HISTORY.PphTsa(1) = COMP3ToVar(sHPInt.PphTsa_2, 5, 2)
                    tD_PAY_HISTORY.PphTsa(2) = COMP3ToVar(sHPInt.PphTsa_3, 5, 2)
                    tD_PAY_HISTORY.PphTsa(3) = COMP3ToVar(sHPInt.PphTsa_4, 5, 2)
                    tD_PAY_HISTORY.PphTsa(4) = COMP3ToVar(sHPInt.PphTsa_5, 5, 2)
                    tD_PAY_HISTORY.PphDefComp = COMP3ToVar(sHPInt.PphDefComp, 5, 2)
                    tD_PAY_HISTORY.PphNtxGross(0) = COMP3ToVar(sHPInt.PphNtxGross_1, 5, 2)
                    tD_PAY_HISTORY.PphNtxGross(1) = COMP3ToVar(sHPInt.PphNtxGross_2, 5, 2)
                    tD_PAY_HISTORY.PphNtxGross(2) = COMP3ToVar(sHPInt.PphNtxGross_3, 5, 2)
                    tD_PAY_HISTORY.PphNtxGross(3) = COMP3ToVar(sHPInt.PphNtxGross_4, 5, 2)
                    tD_PAY_HISTORY.PphNtxGross(4) = COMP3ToVar(sHPInt.PphNtxGross_5, 5, 2)
                    tD_PAY_HISTORY.PphTaiTax(0) = COMP3ToVar(sHPInt.PphTaiTax_1, 5, 2)
                    tD_PAY_HISTORY.PphTaiTax(1) = COMP3ToVar(sHPInt.PphTaiTax_2, 5, 2)
                    tD_PAY_HISTORY.PphTaiTax(2) = COMP3ToVar(sHPInt.PphTaiTax_3, 5, 2)
                    tD_PAY_HISTORY.PphTaiTax(3) = COMP3ToVar(sHPInt.PphTaiTax_4, 5, 2)
                    tD_PAY_HISTORY.PphTaiTax(4) = COMP3ToVar(sHPInt.PphTaiTax_5, 5, 2)
                    tD_PAY_HISTORY.PphFicaGross = COMP3ToVar(sHPInt.PphFicaGross, 5, 2)
                    tD_PAY_HISTORY.PphFica = COMP3ToVar(sHPInt.PphFica, 5, 2)
                    tD_PAY_HISTORY.PphMedicareGross = COMP3ToVar(sHPInt.PphMedicareGross, 5, 2)
                    tD_PAY_HISTORY.PphMedicare = COMP3ToVar(sHPInt.PphMedicare, 5, 2)
                    tD_PAY_HISTORY.PphSurvBen = COMP3ToVar(sHPInt.PphSurvBen, 5, 2)
                    tD_PAY_HISTORY.PphSdiGross = COMP3ToVar(sHPInt.PphSdiGross, 5, 2)
                    tD_PAY_HISTORY.PphSdi = COMP3ToVar(sHPInt.PphSdi, 5, 2)
                    tD_PAY_HISTORY.PphSuiGross = COMP3ToVar(sHPInt.PphSuiGross, 5, 2)
                    tD_PAY_HISTORY.PphSui = COMP3ToVar(sHPInt.PphSui, 5, 2)
                    ' As in the QDBI branch, the three-entry retirement and reserved groups fill
                    ' only indexes 0 to 2.
                    tD_PAY_HISTORY.PphRetSPaid(0) = COMP3ToVar(sHPInt.PphRetSPaid_1, 5, 2)
                    tD_PAY_HISTORY.PphRetSPaid(1) = COMP3ToVar(sHPInt.PphRetSPaid_2, 5, 2)
                    tD_PAY_HISTORY.PphRetSPaid(2) = COMP3ToVar(sHPInt.PphRetSPaid_3, 5, 2)
                    tD_PAY_HISTORY.PphDed = COMP3ToVar(sHPInt.PphDed, 5, 2)
                    tD_PAY_HISTORY.PphEic = COMP3ToVar(sHPInt.PphEic, 5, 2)
                    tD_PAY_HISTORY.PphNetPay = COMP3ToVar(sHPInt.PphNetPay, 5, 2)
                    tD_PAY_HISTORY.PphRetSTs(0) = COMP3ToVar(sHPInt.PphRetSTs_1, 5, 2)
                    tD_PAY_HISTORY.PphRetSTs(1) = COMP3ToVar(sHPInt.PphRetSTs_2, 5, 2)
                    tD_PAY_HISTORY.PphRetSTs(2) = COMP3ToVar(sHPInt.PphRetSTs_3, 5, 2)
                    tD_PAY_HISTORY.PphRetSEmpr(0) = COMP3ToVar(sHPInt.PphRetSEmpr_1, 5, 2)
                    tD_PAY_HISTORY.PphRetSEmpr(1) = COMP3ToVar(sHPInt.PphRetSEmpr_2, 5, 2)
                    tD_PAY_HISTORY.PphRetSEmpr(2) = COMP3ToVar(sHPInt.PphRetSEmpr_3, 5, 2)
                    tD_PAY_HISTORY.PphFicaEmpr = COMP3ToVar(sHPInt.PphFicaEmpr, 5, 2)
                    tD_PAY_HISTORY.PphMediEmpr = COMP3ToVar(sHPInt.PphMediEmpr, 5, 2)
                    tD_PAY_HISTORY.PphRfu(0) = COMP3ToVar(sHPInt.PphRfu_1, 5, 2)
                    tD_PAY_HISTORY.PphRfu(1) = COMP3ToVar(sHPInt.PphRfu_2, 5, 2)
                    tD_PAY_HISTORY.PphRfu(2) = COMP3ToVar(sHPInt.PphRfu_3, 5, 2)
                    tD_PAY_HISTORY.PphCatAmt(0) = COMP3ToVar(sHPInt.PphCatAmt_1, 5, 2)
                    tD_PAY_HISTORY.PphCatAmt(1) = COMP3ToVar(sHPInt.PphCatAmt_2, 5, 2)
                    tD_PAY_HISTORY.PphCatAmt(2) = COMP3ToVar(sHPInt.PphCatAmt_3, 5, 2)
                    tD_PAY_HISTORY.PphCatAmt(3) = COMP3ToVar(sHPInt.PphCatAmt_4, 5, 2)
                    tD_PAY_HISTORY.PphCatAmt(4) = COMP3ToVar(sHPInt.PphCatAmt_5, 5, 2)
                    tD_PAY_HISTORY.PphMiscRfu(0) = COMP3ToVar(sHPInt.PphMiscRfu_1, 5, 2)
                    tD_PAY_HISTORY.PphMiscRfu(1) = COMP3ToVar(sHPInt.PphMiscRfu_2, 5, 2)
                End If
                ' This line is reached only after every conversion in the chosen branch has
                ' succeeded. The caller receives the local record built above, not the instance
                ' the method was called on.
                Return tD_PAY_HISTORY
            Catch ex As Exception
                ' The message box is modal, so the throw below waits until the user dismisses it.
                ' The box shows the original message and stack trace.
                MsgBox("Error in Public FromString." & _
                           "  Class>PERPAY and structure>D_PAY_HISTORY." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                ' The new ApplicationException carries the original message and stack trace only
                ' as text. The original exception is not attached as InnerException, so callers
                ' can inspect only this text, not the original exception's type.
                Throw New System.ApplicationException("Error in Public FromString." & _
                             "  Class>PERPAY and structure>D_PAY_HISTORY." & _
                             "  message>" & ex.Message.ToString & _
                             "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

    End Structure

End Class
