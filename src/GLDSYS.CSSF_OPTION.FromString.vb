' Builds a CSSF_OPTION value from one text record, picking one of two record layouts from the
' DataFormatString argument. The raw text is first parsed by the FromString of a layout-specific
' member: sQDBIInt for the "QDBI" layout, and sHPInt for every other layout. Each parsed field is
' then passed through a QSSHPNET conversion helper and copied into a newly built CSSF_OPTION. The
' two layouts share most scalar fields but differ at the end: QDBI fills Rfu2 through Rfu10, while
' the other layout fills four arrays of twenty slots each. Any exception raised during parsing or
' copying is shown in a message box and then rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Structure CSSF_OPTION
        Implements IMasterfileRetriever

#Region "Method"
        ''' <summary>
        ''' Returns a new CSSF_OPTION and does not fill Me. Its only side effect on the structure is
        ''' that the parse member for the chosen layout is overwritten. str is handed unchanged to
        ''' that member's FromString, so how the text is split into fields is decided there and not
        ''' in this method.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As CSSF_OPTION
            Try
                ' The result starts from the one-argument constructor called with Nothing. Any
                ' field the chosen branch does not assign keeps whatever that constructor gave it.
                ' For example, the trust arrays are never written on the QDBI path, and Rfu2 to
                ' Rfu10 are never written on the other path.
                FromString = New CSSF_OPTION(Nothing)
                ' The format name is upper-cased and trimmed before matching, so " qdbi " becomes
                ' "QDBI" and takes the first branch. Any other value, including a misspelt one,
                ' silently takes the Case Else layout rather than raising an error.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' sQDBIInt is replaced by the record parsed from str. After the call it
                        ' holds the last QDBI record read through this path, and that state
                        ' outlives the returned value. A parse failure inside its FromString jumps
                        ' straight to the Catch, so no partly filled result is returned.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Key and CssfDiNo are the only QDBI fields that go through DeflateString,
                        ' called with 2, "0" and True, rather than HPStrToVBStr. The Case Else
                        ' branch converts the same two fields with HPStrToVBStr. Keys read from
                        ' the two layouts therefore pass through different conversions, and a
                        ' change to key handling has to consider both branches.
                        FromString.Key = QSSHPNET.DeflateString(sQDBIInt.Key, 2, "0", True)
                        ' Same DeflateString call as Key, with the same three extra arguments, so
                        ' both key parts of a QDBI record are converted the same way.
                        FromString.CssfDiNo = QSSHPNET.DeflateString(sQDBIInt.CssfDiNo, 2, "0", True)
                        ' From here on each line copies one parsed field into the same-named field
                        ' of the result through HPStrToVBStr. Each line reads only the parsed
                        ' record and writes a separate field, so the order of these assignments
                        ' does not matter. A new field must be added to both branches if both
                        ' layouts carry it.
                        FromString.SuperName = QSSHPNET.HPStrToVBStr(sQDBIInt.SuperName)
                        FromString.AreaCode = QSSHPNET.HPStrToVBStr(sQDBIInt.AreaCode)
                        FromString.PersNo = QSSHPNET.HPStrToVBStr(sQDBIInt.PersNo)
                        FromString.StrsNo = QSSHPNET.HPStrToVBStr(sQDBIInt.StrsNo)
                        FromString.Cash = QSSHPNET.HPStrToVBStr(sQDBIInt.Cash)
                        FromString.ApSetup = QSSHPNET.HPStrToVBStr(sQDBIInt.ApSetup)
                        FromString.ApPaid = QSSHPNET.HPStrToVBStr(sQDBIInt.ApPaid)
                        FromString.ArSetup = QSSHPNET.HPStrToVBStr(sQDBIInt.ArSetup)
                        FromString.ArPost = QSSHPNET.HPStrToVBStr(sQDBIInt.ArPost)
                        FromString.FundBal = QSSHPNET.HPStrToVBStr(sQDBIInt.FundBal)
                        FromString.StoresBal = QSSHPNET.HPStrToVBStr(sQDBIInt.StoresBal)
                        FromString.AppCtl = QSSHPNET.HPStrToVBStr(sQDBIInt.AppCtl)
                        FromString.RevCtl = QSSHPNET.HPStrToVBStr(sQDBIInt.RevCtl)
                        FromString.ExpCtl = QSSHPNET.HPStrToVBStr(sQDBIInt.ExpCtl)
                        FromString.IncCtl = QSSHPNET.HPStrToVBStr(sQDBIInt.IncCtl)
                        FromString.EncCtl = QSSHPNET.HPStrToVBStr(sQDBIInt.EncCtl)
                        FromString.Stores = QSSHPNET.HPStrToVBStr(sQDBIInt.Stores)
                        FromString.ArReserve = QSSHPNET.HPStrToVBStr(sQDBIInt.ArReserve)
                        FromString.PyLiab = QSSHPNET.HPStrToVBStr(sQDBIInt.PyLiab)
                        FromString.StoresRcv = QSSHPNET.HPStrToVBStr(sQDBIInt.StoresRcv)
                        FromString.ApPaidAbate = QSSHPNET.HPStrToVBStr(sQDBIInt.ApPaidAbate)
                        FromString.ArPostAbate = QSSHPNET.HPStrToVBStr(sQDBIInt.ArPostAbate)
                        FromString.PayEncRsv = QSSHPNET.HPStrToVBStr(sQDBIInt.PayEncRsv)
                        FromString.ApyEncRsv = QSSHPNET.HPStrToVBStr(sQDBIInt.ApyEncRsv)
                        FromString.UtLiabOb = QSSHPNET.HPStrToVBStr(sQDBIInt.UtLiabOb)
                        FromString.UtLiabSo = QSSHPNET.HPStrToVBStr(sQDBIInt.UtLiabSo)
                        FromString.RevCash = QSSHPNET.HPStrToVBStr(sQDBIInt.RevCash)
                        ' The Beg/End pairs that follow are copied independently. Nothing here
                        ' checks that a Beg value sorts before its End value, so any ordering rule
                        ' must be enforced by whoever uses the result.
                        FromString.GlRBeg = QSSHPNET.HPStrToVBStr(sQDBIInt.GlRBeg)
                        FromString.GlREnd = QSSHPNET.HPStrToVBStr(sQDBIInt.GlREnd)
                        FromString.GlBeg = QSSHPNET.HPStrToVBStr(sQDBIInt.GlBeg)
                        FromString.GlEnd = QSSHPNET.HPStrToVBStr(sQDBIInt.GlEnd)
                        FromString.GlABeg = QSSHPNET.HPStrToVBStr(sQDBIInt.GlABeg)
                        FromString.GlAEnd = QSSHPNET.HPStrToVBStr(sQDBIInt.GlAEnd)
                        FromString.GlLBeg = QSSHPNET.HPStrToVBStr(sQDBIInt.GlLBeg)
                        FromString.GlLEnd = QSSHPNET.HPStrToVBStr(sQDBIInt.GlLEnd)
                        FromString.GlWBeg = QSSHPNET.HPStrToVBStr(sQDBIInt.GlWBeg)
                        FromString.GlWEnd = QSSHPNET.HPStrToVBStr(sQDBIInt.GlWEnd)
                        FromString.IncBeg = QSSHPNET.HPStrToVBStr(sQDBIInt.IncBeg)
                        FromString.IncEnd = QSSHPNET.HPStrToVBStr(sQDBIInt.IncEnd)
                        FromString.ExpBeg = QSSHPNET.HPStrToVBStr(sQDBIInt.ExpBeg)
                        FromString.ExpEnd = QSSHPNET.HPStrToVBStr(sQDBIInt.ExpEnd)
                        FromString.PayBeg = QSSHPNET.HPStrToVBStr(sQDBIInt.PayBeg)
                        FromString.PayEnd = QSSHPNET.HPStrToVBStr(sQDBIInt.PayEnd)
                        FromString.ApTrBeg = QSSHPNET.HPStrToVBStr(sQDBIInt.ApTrBeg)
                        FromString.ApTrEnd = QSSHPNET.HPStrToVBStr(sQDBIInt.ApTrEnd)
                        FromString.BenBeg = QSSHPNET.HPStrToVBStr(sQDBIInt.BenBeg)
                        FromString.BenEnd = QSSHPNET.HPStrToVBStr(sQDBIInt.BenEnd)
                        FromString.GlBcBeg = QSSHPNET.HPStrToVBStr(sQDBIInt.GlBcBeg)
                        FromString.GlBcEnd = QSSHPNET.HPStrToVBStr(sQDBIInt.GlBcEnd)
                        FromString.GlAcBeg = QSSHPNET.HPStrToVBStr(sQDBIInt.GlAcBeg)
                        FromString.GlAcEnd = QSSHPNET.HPStrToVBStr(sQDBIInt.GlAcEnd)
                        FromString.GlNoBeg = QSSHPNET.HPStrToVBStr(sQDBIInt.GlNoBeg)
                        FromString.GlNoEnd = QSSHPNET.HPStrToVBStr(sQDBIInt.GlNoEnd)
                        ' PayAccrual is the last scalar field the two branches share before their
                        ' tails diverge.
                        FromString.PayAccrual = QSSHPNET.HPStrToVBStr(sQDBIInt.PayAccrual)
                        ' Filler and AuditId are copied in both branches, so these two fields are
                        ' filled whatever the layout.
                        FromString.Filler = QSSHPNET.HPStrToVBStr(sQDBIInt.Filler)
                        FromString.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        ' Rfu2 through Rfu10 are set only on the QDBI path, and Rfu1 is not
                        ' assigned anywhere in this method. Code reading the result of a non-QDBI
                        ' parse gets only what the constructor left in these fields.
                        FromString.Rfu2 = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu2)
                        FromString.Rfu3 = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu3)
                        FromString.Rfu4 = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu4)
                        FromString.Rfu5 = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu5)
                        FromString.Rfu6 = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu6)
                        FromString.Rfu7 = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu7)
                        FromString.Rfu8 = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu8)
                        FromString.Rfu9 = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu9)
                        FromString.Rfu10 = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu10)
                    ' Every format name other than "QDBI" after normalisation ends up here, so
                    ' this layout acts as the default.
                    Case Else
                        ' sHPInt is overwritten with the record parsed from str, just as sQDBIInt
                        ' is on the other path. The previously parsed record is lost after this
                        ' call.
                        sHPInt = sHPInt.FromString(str)
                        ' In this layout Key and CssfDiNo go through the same HPStrToVBStr
                        ' conversion as every other field, unlike the QDBI branch.
                        FromString.Key = QSSHPNET.HPStrToVBStr(sHPInt.Key)
                        FromString.CssfDiNo = QSSHPNET.HPStrToVBStr(sHPInt.CssfDiNo)
                        FromString.SuperName = QSSHPNET.HPStrToVBStr(sHPInt.SuperName)
                        FromString.AreaCode = QSSHPNET.HPStrToVBStr(sHPInt.AreaCode)
                        FromString.PersNo = QSSHPNET.HPStrToVBStr(sHPInt.PersNo)
                        FromString.StrsNo = QSSHPNET.HPStrToVBStr(sHPInt.StrsNo)
                        FromString.Cash = QSSHPNET.HPStrToVBStr(sHPInt.Cash)
                        FromString.ApSetup = QSSHPNET.HPStrToVBStr(sHPInt.ApSetup)
                        FromString.ApPaid = QSSHPNET.HPStrToVBStr(sHPInt.ApPaid)
                        FromString.ArSetup = QSSHPNET.HPStrToVBStr(sHPInt.ArSetup)
                        FromString.ArPost = QSSHPNET.HPStrToVBStr(sHPInt.ArPost)
                        FromString.FundBal = QSSHPNET.HPStrToVBStr(sHPInt.FundBal)
                        FromString.StoresBal = QSSHPNET.HPStrToVBStr(sHPInt.StoresBal)
                        FromString.AppCtl = QSSHPNET.HPStrToVBStr(sHPInt.AppCtl)
                        FromString.RevCtl = QSSHPNET.HPStrToVBStr(sHPInt.RevCtl)
                        FromString.ExpCtl = QSSHPNET.HPStrToVBStr(sHPInt.ExpCtl)
                        FromString.IncCtl = QSSHPNET.HPStrToVBStr(sHPInt.IncCtl)
                        FromString.EncCtl = QSSHPNET.HPStrToVBStr(sHPInt.EncCtl)
                        FromString.Stores = QSSHPNET.HPStrToVBStr(sHPInt.Stores)
                        FromString.ArReserve = QSSHPNET.HPStrToVBStr(sHPInt.ArReserve)
                        FromString.PyLiab = QSSHPNET.HPStrToVBStr(sHPInt.PyLiab)
                        FromString.StoresRcv = QSSHPNET.HPStrToVBStr(sHPInt.StoresRcv)
                        FromString.ApPaidAbate = QSSHPNET.HPStrToVBStr(sHPInt.ApPaidAbate)
                        FromString.ArPostAbate = QSSHPNET.HPStrToVBStr(sHPInt.ArPostAbate)
                        FromString.PayEncRsv = QSSHPNET.HPStrToVBStr(sHPInt.PayEncRsv)
                        FromString.ApyEncRsv = QSSHPNET.HPStrToVBStr(sHPInt.ApyEncRsv)
                        FromString.UtLiabOb = QSSHPNET.HPStrToVBStr(sHPInt.UtLiabOb)
                        FromString.UtLiabSo = QSSHPNET.HPStrToVBStr(sHPInt.UtLiabSo)
                        FromString.RevCash = QSSHPNET.HPStrToVBStr(sHPInt.RevCash)
                        FromString.GlRBeg = QSSHPNET.HPStrToVBStr(sHPInt.GlRBeg)
                        FromString.GlREnd = QSSHPNET.HPStrToVBStr(sHPInt.GlREnd)
                        FromString.GlBeg = QSSHPNET.HPStrToVBStr(sHPInt.GlBeg)
                        FromString.GlEnd = QSSHPNET.HPStrToVBStr(sHPInt.GlEnd)
                        FromString.GlABeg = QSSHPNET.HPStrToVBStr(sHPInt.GlABeg)
                        FromString.GlAEnd = QSSHPNET.HPStrToVBStr(sHPInt.GlAEnd)
                        FromString.GlLBeg = QSSHPNET.HPStrToVBStr(sHPInt.GlLBeg)
                        FromString.GlLEnd = QSSHPNET.HPStrToVBStr(sHPInt.GlLEnd)
                        FromString.GlWBeg = QSSHPNET.HPStrToVBStr(sHPInt.GlWBeg)
                        FromString.GlWEnd = QSSHPNET.HPStrToVBStr(sHPInt.GlWEnd)
                        FromString.IncBeg = QSSHPNET.HPStrToVBStr(sHPInt.IncBeg)
                        FromString.IncEnd = QSSHPNET.HPStrToVBStr(sHPInt.IncEnd)
                        FromString.ExpBeg = QSSHPNET.HPStrToVBStr(sHPInt.ExpBeg)
                        FromString.ExpEnd = QSSHPNET.HPStrToVBStr(sHPInt.ExpEnd)
                        FromString.PayBeg = QSSHPNET.HPStrToVBStr(sHPInt.PayBeg)
                        FromString.PayEnd = QSSHPNET.HPStrToVBStr(sHPInt.PayEnd)
                        FromString.ApTrBeg = QSSHPNET.HPStrToVBStr(sHPInt.ApTrBeg)
                        FromString.ApTrEnd = QSSHPNET.HPStrToVBStr(sHPInt.ApTrEnd)
                        FromString.BenBeg = QSSHPNET.HPStrToVBStr(sHPInt.BenBeg)
                        FromString.BenEnd = QSSHPNET.HPStrToVBStr(sHPInt.BenEnd)
                        FromString.GlBcBeg = QSSHPNET.HPStrToVBStr(sHPInt.GlBcBeg)
                        FromString.GlBcEnd = QSSHPNET.HPStrToVBStr(sHPInt.GlBcEnd)
                        FromString.GlAcBeg = QSSHPNET.HPStrToVBStr(sHPInt.GlAcBeg)
                        FromString.GlAcEnd = QSSHPNET.HPStrToVBStr(sHPInt.GlAcEnd)
                        FromString.GlNoBeg = QSSHPNET.HPStrToVBStr(sHPInt.GlNoBeg)
                        FromString.GlNoEnd = QSSHPNET.HPStrToVBStr(sHPInt.GlNoEnd)
                        ' PayAccrual closes the shared block. Everything below is specific to this
                        ' layout: four numbered groups of twenty fields, followed by Filler and
                        ' AuditId.
                        FromString.PayAccrual = QSSHPNET.HPStrToVBStr(sHPInt.PayAccrual)
                        ' The parsed record numbers its fields from 1, but the result arrays are
                        ' indexed from 0. So TrustFund_1 goes to TrustFund(0) and TrustFund_20
                        ' goes to TrustFund(19). These writes need TrustFund to already hold at
                        ' least twenty slots; a shorter or missing array throws here, and the
                        ' Catch reports it.
                        FromString.TrustFund(0) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_1)
                        FromString.TrustFund(1) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_2)
                        FromString.TrustFund(2) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_3)
                        FromString.TrustFund(3) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_4)
                        FromString.TrustFund(4) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_5)
                        FromString.TrustFund(5) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_6)
                        FromString.TrustFund(6) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_7)
                        FromString.TrustFund(7) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_8)
                        FromString.TrustFund(8) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_9)
                        FromString.TrustFund(9) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_10)
                        FromString.TrustFund(10) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_11)
                        FromString.TrustFund(11) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_12)
                        FromString.TrustFund(12) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_13)
                        FromString.TrustFund(13) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_14)
                        FromString.TrustFund(14) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_15)
                        FromString.TrustFund(15) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_16)
                        FromString.TrustFund(16) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_17)
                        FromString.TrustFund(17) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_18)
                        FromString.TrustFund(18) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_19)
                        FromString.TrustFund(19) = QSSHPNET.HPStrToVBStr(sHPInt.TrustFund_20)
                        ' TrustCdCtl uses the same one-lower index mapping: TrustCdCtl_1 lands in
                        ' slot 0 and TrustCdCtl_20 in slot 19. The array must hold twenty slots
                        ' before this block runs.
                        FromString.TrustCdCtl(0) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_1)
                        FromString.TrustCdCtl(1) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_2)
                        FromString.TrustCdCtl(2) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_3)
                        FromString.TrustCdCtl(3) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_4)
                        FromString.TrustCdCtl(4) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_5)
                        FromString.TrustCdCtl(5) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_6)
                        FromString.TrustCdCtl(6) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_7)
                        FromString.TrustCdCtl(7) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_8)
                        FromString.TrustCdCtl(8) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_9)
                        FromString.TrustCdCtl(9) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_10)
                        FromString.TrustCdCtl(10) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_11)
                        FromString.TrustCdCtl(11) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_12)
                        FromString.TrustCdCtl(12) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_13)
                        FromString.TrustCdCtl(13) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_14)
                        FromString.TrustCdCtl(14) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_15)
                        FromString.TrustCdCtl(15) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_16)
                        FromString.TrustCdCtl(16) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_17)
                        FromString.TrustCdCtl(17) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_18)
                        FromString.TrustCdCtl(18) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_19)
                        FromString.TrustCdCtl(19) = QSSHPNET.HPStrToVBStr(sHPInt.TrustCdCtl_20)
                        ' TrustSubfund follows the same scheme, with TrustSubfund_n written to
                        ' TrustSubfund(n - 1). For example, TrustSubfund_11 fills slot 10.
                        FromString.TrustSubfund(0) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_1)
                        FromString.TrustSubfund(1) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_2)
                        FromString.TrustSubfund(2) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_3)
                        FromString.TrustSubfund(3) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_4)
                        FromString.TrustSubfund(4) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_5)
                        FromString.TrustSubfund(5) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_6)
                        FromString.TrustSubfund(6) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_7)
                        FromString.TrustSubfund(7) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_8)
                        FromString.TrustSubfund(8) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_9)
                        FromString.TrustSubfund(9) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_10)
                        FromString.TrustSubfund(10) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_11)
                        FromString.TrustSubfund(11) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_12)
                        FromString.TrustSubfund(12) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_13)
                        FromString.TrustSubfund(13) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_14)
                        FromString.TrustSubfund(14) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_15)
                        FromString.TrustSubfund(15) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_16)
                        FromString.TrustSubfund(16) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_17)
                        FromString.TrustSubfund(17) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_18)
                        FromString.TrustSubfund(18) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_19)
                        FromString.TrustSubfund(19) = QSSHPNET.HPStrToVBStr(sHPInt.TrustSubfund_20)
                        ' TrustLiabOb is the fourth and last numbered group, again mapping _1.._20
                        ' onto indices 0..19. The slot for position n in any of the four arrays
                        ' refers to the same numbered position in the parsed record.
                        FromString.TrustLiabOb(0) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_1)
                        FromString.TrustLiabOb(1) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_2)
                        FromString.TrustLiabOb(2) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_3)
                        FromString.TrustLiabOb(3) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_4)
                        FromString.TrustLiabOb(4) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_5)
                        FromString.TrustLiabOb(5) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_6)
                        FromString.TrustLiabOb(6) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_7)
                        FromString.TrustLiabOb(7) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_8)
                        FromString.TrustLiabOb(8) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_9)
                        FromString.TrustLiabOb(9) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_10)
                        FromString.TrustLiabOb(10) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_11)
                        FromString.TrustLiabOb(11) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_12)
                        FromString.TrustLiabOb(12) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_13)
                        FromString.TrustLiabOb(13) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_14)
                        FromString.TrustLiabOb(14) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_15)
                        FromString.TrustLiabOb(15) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_16)
                        FromString.TrustLiabOb(16) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_17)
                        FromString.TrustLiabOb(17) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_18)
                        FromString.TrustLiabOb(18) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_19)
                        FromString.TrustLiabOb(19) = QSSHPNET.HPStrToVBStr(sHPInt.TrustLiabOb_20)
                        ' Filler and AuditId are copied last in this branch. Their placement after
                        ' the arrays has no effect on the result, since each assignment is
                        ' independent.
                        FromString.Filler = QSSHPNET.HPStrToVBStr(sHPInt.Filler)
                        FromString.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                End Select

            Catch ex As Exception
                ' A modal message box showing the message and stack trace appears before the
                ' exception leaves the method. An interactive caller therefore sees the error even
                ' if it later catches the exception.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The rethrown ApplicationException repeats the same text as the message box. The
                ' original message and stack trace reach the caller only as part of this string,
                ' not as a separate exception object, so a caller cannot test for the original
                ' exception type.
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

#End Region 'Method

    End Structure 'CSSF_OPTION

End Class 'GLDSYS
