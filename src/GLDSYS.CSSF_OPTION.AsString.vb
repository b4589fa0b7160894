Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
	
	Partial Structure CSSF_OPTION
			Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds one fixed-width record string from every option field. The format name picks the
        ''' layout: "QDBI" gives the database-interface layout, and any other value gives the host
        ''' layout. Each field is right-padded with spaces to its width, and a field that is Nothing
        ''' is sent as all spaces of that width, so an unset field still fills its whole slot.
        ''' Errors are shown in a message box and then raised again as an ApplicationException.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString

            ' This is assigned only at the end of a successful Try. Every failure path throws
            ' before the Return, so the Return never sees it unset.
            Dim sCssfOptionString As String

            ' Case and surrounding blanks are ignored, so " qdbi " and "QDBI" both select the
            ' database-interface layout.
            Dim sDataFormat As String = Trim(UCase(DataFormatString))

            ' Only this exact name selects the QDBI layout. A misspelt name does not fail; it
            ' quietly produces the HP layout, which has different widths and fields.
            If sDataFormat = "QDBI" Then

                ' Any failure while converting a field, including one inside InflateString or
                ' VBStrToHPStr, ends up in the Catch below, and no string is returned.
                Try
                    ' The fields of sQDBIInt are assigned on this structure itself, so after the
                    ' call that member holds the values converted here.
                    With Me.sQDBIInt

                        ' Key and CssfDiNo are 3 wide in this layout and 2 wide in the HP layout.
                        ' Here they go through InflateString rather than VBStrToHPStr, so a width
                        ' change to these keys has to be made separately in each branch.
                        If Me.Key IsNot Nothing Then
                            ' PadRight only lengthens: "7" becomes "7" plus two spaces. A value
                            ' that is already 3 or more characters long is passed on at its full
                            ' length.
                            .Key = QSSHPNET.InflateString(Me.Key.PadRight(3), 3)
                        Else
                            ' Nothing becomes three spaces, so the key slot keeps its width
                            ' instead of shrinking.
                            .Key = QSSHPNET.InflateString(Space(3), 3)
                        End If
                        ' CssfDiNo has its own Nothing test, separate from Key's. A Nothing Key
                        ' next to a set CssfDiNo still gives three blanks followed by the CssfDiNo
                        ' text, and no field's test ever changes how another field is converted.
                        If Me.CssfDiNo IsNot Nothing Then
                            ' Example: "12" is padded to "12" plus one space before InflateString
                            ' receives it. The 3 passed as the second argument is the same width
                            ' PadRight used, so change the two numbers together.
                            .CssfDiNo = QSSHPNET.InflateString(Me.CssfDiNo.PadRight(3), 3)
                        Else
                            ' With both keys Nothing, each InflateString call receives three
                            ' spaces. Either way, the widths requested so far reach 6 of the 588
                            ' this branch builds.
                            .CssfDiNo = QSSHPNET.InflateString(Space(3), 3)
                        End If
                        ' From here on every field goes through VBStrToHPStr with the same number
                        ' as its PadRight. Keep the two numbers equal when a width changes.
                        If Me.SuperName IsNot Nothing Then
                            ' Example: "ABC" is sent as "ABC" followed by 47 spaces.
                            .SuperName = QSSHPNET.VBStrToHPStr(Me.SuperName.PadRight(50), 50)
                        Else
                            ' The Else still supplies 50 spaces, so the requested widths reach 56
                            ' after SuperName whether or not a name is set.
                            .SuperName = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' AreaCode, PersNo and StrsNo are 4 wide in both layouts.
                        If Me.AreaCode IsNot Nothing Then
                            ' Example: AreaCode "12" becomes "12" plus two spaces, and the running
                            ' total of requested widths reaches 60 after this field.
                            .AreaCode = QSSHPNET.VBStrToHPStr(Me.AreaCode.PadRight(4), 4)
                        Else
                            ' A Nothing AreaCode is sent as four blanks rather than skipped, so
                            ' every later field is assigned after the same running width of 60.
                            .AreaCode = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' PersNo uses the same test and width as AreaCode, and the running total
                        ' reaches 64 after it.
                        If Me.PersNo IsNot Nothing Then
                            ' A five-character PersNo such as "12345" is not shortened by
                            ' PadRight(4). VBStrToHPStr therefore receives five characters with a
                            ' width of 4, and that helper alone decides what becomes of the extra
                            ' character.
                            .PersNo = QSSHPNET.VBStrToHPStr(Me.PersNo.PadRight(4), 4)
                        Else
                            .PersNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' StrsNo is the last of the short fields and brings the running total to
                        ' 68. That is where the run of fifty 8-wide account fields begins in
                        ' assignment order.
                        If Me.StrsNo IsNot Nothing Then
                            .StrsNo = QSSHPNET.VBStrToHPStr(Me.StrsNo.PadRight(4), 4)
                        Else
                            .StrsNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' The account fields from Cash through PayAccrual are all 8 wide in both
                        ' layouts: 50 fields, 400 characters of requested width. Example: "1100"
                        ' is sent as "1100" followed by four spaces.
                        If Me.Cash IsNot Nothing Then
                            ' Cash is the first of the fifty account fields, and the running total
                            ' goes from 68 to 76 here.
                            .Cash = QSSHPNET.VBStrToHPStr(Me.Cash.PadRight(8), 8)
                        Else
                            ' A Nothing Cash still uses its 8 characters, so ApSetup is assigned
                            ' after 76 requested characters whether Cash is set or not.
                            .Cash = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ApSetup IsNot Nothing Then
                            ' Example: "2100" is passed as "2100" followed by four spaces, and the
                            ' running total reaches 84 after ApSetup.
                            .ApSetup = QSSHPNET.VBStrToHPStr(Me.ApSetup.PadRight(8), 8)
                        Else
                            .ApSetup = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' ApPaid brings the total to 92. Fields are converted one at a time in
                        ' this order. If a conversion throws here, Key through ApSetup already
                        ' hold their new values in sQDBIInt, while ApPaid and every later field
                        ' keep whatever they held before this call.
                        If Me.ApPaid IsNot Nothing Then
                            .ApPaid = QSSHPNET.VBStrToHPStr(Me.ApPaid.PadRight(8), 8)
                        Else
                            .ApPaid = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' ArSetup brings the total to 100. Each assignment reads only its own
                        ' field of Me. The order of these blocks therefore affects only which
                        ' fields are already updated when an error stops the branch, not the
                        ' values they receive.
                        If Me.ArSetup IsNot Nothing Then
                            .ArSetup = QSSHPNET.VBStrToHPStr(Me.ArSetup.PadRight(8), 8)
                        Else
                            .ArSetup = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' ArPost ends at 108. Example: a ten-character code "1234567890" is still
                        ' ten long after PadRight(8), and VBStrToHPStr alone decides what is done
                        ' with the two characters past the width.
                        If Me.ArPost IsNot Nothing Then
                            .ArPost = QSSHPNET.VBStrToHPStr(Me.ArPost.PadRight(8), 8)
                        Else
                            .ArPost = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' FundBal ends at 116. A Nothing value gives eight blanks, exactly as an
                        ' unset Cash does, so no blank account field is told apart from another.
                        If Me.FundBal IsNot Nothing Then
                            .FundBal = QSSHPNET.VBStrToHPStr(Me.FundBal.PadRight(8), 8)
                        Else
                            .FundBal = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' StoresBal ends at 124. The HP branch converts this field at the same
                        ' width, so changing the 8 here alone would make the two layouts disagree
                        ' for it.
                        If Me.StoresBal IsNot Nothing Then
                            .StoresBal = QSSHPNET.VBStrToHPStr(Me.StoresBal.PadRight(8), 8)
                        Else
                            .StoresBal = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' AppCtl ends at 132. AppCtl, RevCtl, ExpCtl, IncCtl and EncCtl are
                        ' converted one after another at the same 8-character width.
                        If Me.AppCtl IsNot Nothing Then
                            .AppCtl = QSSHPNET.VBStrToHPStr(Me.AppCtl.PadRight(8), 8)
                        Else
                            .AppCtl = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' RevCtl ends at 140. Example: a RevCtl of "4000" becomes "4000" and four
                        ' spaces.
                        If Me.RevCtl IsNot Nothing Then
                            .RevCtl = QSSHPNET.VBStrToHPStr(Me.RevCtl.PadRight(8), 8)
                        Else
                            .RevCtl = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' ExpCtl ends at 148. Like every block here, it reads only Me.ExpCtl and
                        ' writes only the field of the same name in sQDBIInt.
                        If Me.ExpCtl IsNot Nothing Then
                            .ExpCtl = QSSHPNET.VBStrToHPStr(Me.ExpCtl.PadRight(8), 8)
                        Else
                            .ExpCtl = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' IncCtl ends at 156. It is a different field from IncBeg and IncEnd
                        ' further down, and each of the three is tested and padded on its own.
                        If Me.IncCtl IsNot Nothing Then
                            .IncCtl = QSSHPNET.VBStrToHPStr(Me.IncCtl.PadRight(8), 8)
                        Else
                            .IncCtl = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' EncCtl ends at 164, the last of the five control accounts.
                        If Me.EncCtl IsNot Nothing Then
                            .EncCtl = QSSHPNET.VBStrToHPStr(Me.EncCtl.PadRight(8), 8)
                        Else
                            .EncCtl = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Stores ends at 172. It is separate from StoresBal and StoresRcv, and
                        ' each has its own Nothing test and 8-character width.
                        If Me.Stores IsNot Nothing Then
                            .Stores = QSSHPNET.VBStrToHPStr(Me.Stores.PadRight(8), 8)
                        Else
                            .Stores = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' ArReserve ends at 180. Example: a Nothing ArReserve gives eight blanks,
                        ' and PyLiab is still assigned after 180 requested characters.
                        If Me.ArReserve IsNot Nothing Then
                            .ArReserve = QSSHPNET.VBStrToHPStr(Me.ArReserve.PadRight(8), 8)
                        Else
                            .ArReserve = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' PyLiab ends at 188.
                        If Me.PyLiab IsNot Nothing Then
                            .PyLiab = QSSHPNET.VBStrToHPStr(Me.PyLiab.PadRight(8), 8)
                        Else
                            .PyLiab = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' StoresRcv ends at 196, so a blank StoresRcv and a blank Stores together
                        ' still request 16 characters.
                        If Me.StoresRcv IsNot Nothing Then
                            .StoresRcv = QSSHPNET.VBStrToHPStr(Me.StoresRcv.PadRight(8), 8)
                        Else
                            .StoresRcv = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' ApPaidAbate ends at 204. It is converted with no reference to ApPaid, so
                        ' either can be set while the other is blank.
                        If Me.ApPaidAbate IsNot Nothing Then
                            .ApPaidAbate = QSSHPNET.VBStrToHPStr(Me.ApPaidAbate.PadRight(8), 8)
                        Else
                            .ApPaidAbate = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' ArPostAbate ends at 212, again with no link in the code to ArPost.
                        If Me.ArPostAbate IsNot Nothing Then
                            .ArPostAbate = QSSHPNET.VBStrToHPStr(Me.ArPostAbate.PadRight(8), 8)
                        Else
                            .ArPostAbate = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' PayEncRsv ends at 220.
                        If Me.PayEncRsv IsNot Nothing Then
                            .PayEncRsv = QSSHPNET.VBStrToHPStr(Me.PayEncRsv.PadRight(8), 8)
                        Else
                            .PayEncRsv = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' ApyEncRsv ends at 228. Its name differs from PayEncRsv by one letter,
                        ' and the two are separate fields read and written independently.
                        If Me.ApyEncRsv IsNot Nothing Then
                            .ApyEncRsv = QSSHPNET.VBStrToHPStr(Me.ApyEncRsv.PadRight(8), 8)
                        Else
                            .ApyEncRsv = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' UtLiabOb ends at 236.
                        If Me.UtLiabOb IsNot Nothing Then
                            .UtLiabOb = QSSHPNET.VBStrToHPStr(Me.UtLiabOb.PadRight(8), 8)
                        Else
                            .UtLiabOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' UtLiabSo ends at 244.
                        If Me.UtLiabSo IsNot Nothing Then
                            .UtLiabSo = QSSHPNET.VBStrToHPStr(Me.UtLiabSo.PadRight(8), 8)
                        Else
                            .UtLiabSo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' RevCash ends at 252. It is separate from Cash, so setting Cash leaves
                        ' RevCash as eight blanks when RevCash is Nothing.
                        If Me.RevCash IsNot Nothing Then
                            .RevCash = QSSHPNET.VBStrToHPStr(Me.RevCash.PadRight(8), 8)
                        Else
                            .RevCash = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlRBeg opens the Beg and End pairs and ends at 260. Each half is tested
                        ' on its own. A set GlRBeg with a Nothing GlREnd sends the start text
                        ' followed by eight blanks, and nothing here compares the two values or
                        ' checks their order.
                        If Me.GlRBeg IsNot Nothing Then
                            .GlRBeg = QSSHPNET.VBStrToHPStr(Me.GlRBeg.PadRight(8), 8)
                        Else
                            .GlRBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlREnd ends at 268.
                        If Me.GlREnd IsNot Nothing Then
                            .GlREnd = QSSHPNET.VBStrToHPStr(Me.GlREnd.PadRight(8), 8)
                        Else
                            .GlREnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlBeg ends at 276. Example: GlBeg "1000" and GlEnd "1999" are sent as
                        ' "1000" and "1999", each followed by four spaces, with no check that the
                        ' first is lower.
                        If Me.GlBeg IsNot Nothing Then
                            .GlBeg = QSSHPNET.VBStrToHPStr(Me.GlBeg.PadRight(8), 8)
                        Else
                            .GlBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlEnd ends at 284.
                        If Me.GlEnd IsNot Nothing Then
                            .GlEnd = QSSHPNET.VBStrToHPStr(Me.GlEnd.PadRight(8), 8)
                        Else
                            .GlEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlABeg ends at 292.
                        If Me.GlABeg IsNot Nothing Then
                            .GlABeg = QSSHPNET.VBStrToHPStr(Me.GlABeg.PadRight(8), 8)
                        Else
                            .GlABeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlAEnd ends at 300, the halfway point of the 600-character... no longer
                        ' than 588 in total; after it, 288 characters of requested width remain in
                        ' this branch.
                        If Me.GlAEnd IsNot Nothing Then
                            .GlAEnd = QSSHPNET.VBStrToHPStr(Me.GlAEnd.PadRight(8), 8)
                        Else
                            .GlAEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlLBeg ends at 308.
                        If Me.GlLBeg IsNot Nothing Then
                            .GlLBeg = QSSHPNET.VBStrToHPStr(Me.GlLBeg.PadRight(8), 8)
                        Else
                            .GlLBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlLEnd ends at 316.
                        If Me.GlLEnd IsNot Nothing Then
                            .GlLEnd = QSSHPNET.VBStrToHPStr(Me.GlLEnd.PadRight(8), 8)
                        Else
                            .GlLEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlWBeg ends at 324.
                        If Me.GlWBeg IsNot Nothing Then
                            .GlWBeg = QSSHPNET.VBStrToHPStr(Me.GlWBeg.PadRight(8), 8)
                        Else
                            .GlWBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlWEnd ends at 332.
                        If Me.GlWEnd IsNot Nothing Then
                            .GlWEnd = QSSHPNET.VBStrToHPStr(Me.GlWEnd.PadRight(8), 8)
                        Else
                            .GlWEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' IncBeg ends at 340. Its range pair is converted independently of IncCtl
                        ' above.
                        If Me.IncBeg IsNot Nothing Then
                            .IncBeg = QSSHPNET.VBStrToHPStr(Me.IncBeg.PadRight(8), 8)
                        Else
                            .IncBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' IncEnd ends at 348.
                        If Me.IncEnd IsNot Nothing Then
                            .IncEnd = QSSHPNET.VBStrToHPStr(Me.IncEnd.PadRight(8), 8)
                        Else
                            .IncEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' ExpBeg ends at 356.
                        If Me.ExpBeg IsNot Nothing Then
                            .ExpBeg = QSSHPNET.VBStrToHPStr(Me.ExpBeg.PadRight(8), 8)
                        Else
                            .ExpBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' ExpEnd ends at 364.
                        If Me.ExpEnd IsNot Nothing Then
                            .ExpEnd = QSSHPNET.VBStrToHPStr(Me.ExpEnd.PadRight(8), 8)
                        Else
                            .ExpEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' PayBeg ends at 372.
                        If Me.PayBeg IsNot Nothing Then
                            .PayBeg = QSSHPNET.VBStrToHPStr(Me.PayBeg.PadRight(8), 8)
                        Else
                            .PayBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' PayEnd ends at 380.
                        If Me.PayEnd IsNot Nothing Then
                            .PayEnd = QSSHPNET.VBStrToHPStr(Me.PayEnd.PadRight(8), 8)
                        Else
                            .PayEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' ApTrBeg ends at 388.
                        If Me.ApTrBeg IsNot Nothing Then
                            .ApTrBeg = QSSHPNET.VBStrToHPStr(Me.ApTrBeg.PadRight(8), 8)
                        Else
                            .ApTrBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' ApTrEnd ends at 396.
                        If Me.ApTrEnd IsNot Nothing Then
                            .ApTrEnd = QSSHPNET.VBStrToHPStr(Me.ApTrEnd.PadRight(8), 8)
                        Else
                            .ApTrEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' BenBeg ends at 404.
                        If Me.BenBeg IsNot Nothing Then
                            .BenBeg = QSSHPNET.VBStrToHPStr(Me.BenBeg.PadRight(8), 8)
                        Else
                            .BenBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' BenEnd ends at 412.
                        If Me.BenEnd IsNot Nothing Then
                            .BenEnd = QSSHPNET.VBStrToHPStr(Me.BenEnd.PadRight(8), 8)
                        Else
                            .BenEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlBcBeg ends at 420.
                        If Me.GlBcBeg IsNot Nothing Then
                            .GlBcBeg = QSSHPNET.VBStrToHPStr(Me.GlBcBeg.PadRight(8), 8)
                        Else
                            .GlBcBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlBcEnd ends at 428.
                        If Me.GlBcEnd IsNot Nothing Then
                            .GlBcEnd = QSSHPNET.VBStrToHPStr(Me.GlBcEnd.PadRight(8), 8)
                        Else
                            .GlBcEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlAcBeg ends at 436.
                        If Me.GlAcBeg IsNot Nothing Then
                            .GlAcBeg = QSSHPNET.VBStrToHPStr(Me.GlAcBeg.PadRight(8), 8)
                        Else
                            .GlAcBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlAcEnd ends at 444.
                        If Me.GlAcEnd IsNot Nothing Then
                            .GlAcEnd = QSSHPNET.VBStrToHPStr(Me.GlAcEnd.PadRight(8), 8)
                        Else
                            .GlAcEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlNoBeg ends at 452.
                        If Me.GlNoBeg IsNot Nothing Then
                            .GlNoBeg = QSSHPNET.VBStrToHPStr(Me.GlNoBeg.PadRight(8), 8)
                        Else
                            .GlNoBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' GlNoEnd ends at 460.
                        If Me.GlNoEnd IsNot Nothing Then
                            .GlNoEnd = QSSHPNET.VBStrToHPStr(Me.GlNoEnd.PadRight(8), 8)
                        Else
                            .GlNoEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' PayAccrual is the fiftieth account field and brings the total to 468,
                        ' which is 68 plus 50 times 8.
                        If Me.PayAccrual IsNot Nothing Then
                            .PayAccrual = QSSHPNET.VBStrToHPStr(Me.PayAccrual.PadRight(8), 8)
                        Else
                            .PayAccrual = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Filler is padded like any other field, so any text it holds is written
                        ' into the record, not forced to blanks. Nothing gives 40 spaces.
                        If Me.Filler IsNot Nothing Then
                            ' Filler ends at 508. Example: a Filler holding "X" is sent as "X"
                            ' followed by 39 spaces.
                            .Filler = QSSHPNET.VBStrToHPStr(Me.Filler.PadRight(40), 40)
                        Else
                            ' With Filler Nothing, the 40 blanks still bring the total to 508
                            ' before AuditId.
                            .Filler = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If
                        ' AuditId is 8 wide here but only 4 wide in the HP layout.
                        If Me.AuditId IsNot Nothing Then
                            ' AuditId ends at 516. Example: "AB12" becomes "AB12" plus four spaces
                            ' in this layout, while the HP branch pads the same value only to 4,
                            ' with no added spaces.
                            .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8)
                        Else
                            ' A Nothing AuditId gives eight blanks in this layout, against four in
                            ' the HP layout.
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Rfu2 through Rfu10 are written only in this layout. The HP layout has
                        ' none of them and carries the four trust tables instead.
                        If Me.Rfu2 IsNot Nothing Then
                            ' Rfu2 ends at 524. The list starts at 2, so no Rfu1 is assigned in
                            ' this method.
                            .Rfu2 = QSSHPNET.VBStrToHPStr(Me.Rfu2.PadRight(8), 8)
                        Else
                            .Rfu2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Rfu3 IsNot Nothing Then
                            ' Rfu3 ends at 532.
                            .Rfu3 = QSSHPNET.VBStrToHPStr(Me.Rfu3.PadRight(8), 8)
                        Else
                            .Rfu3 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Rfu4 IsNot Nothing Then
                            ' Rfu4 ends at 540.
                            .Rfu4 = QSSHPNET.VBStrToHPStr(Me.Rfu4.PadRight(8), 8)
                        Else
                            .Rfu4 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Rfu5 IsNot Nothing Then
                            ' Rfu5 ends at 548.
                            .Rfu5 = QSSHPNET.VBStrToHPStr(Me.Rfu5.PadRight(8), 8)
                        Else
                            .Rfu5 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Rfu6 IsNot Nothing Then
                            ' Rfu6 ends at 556.
                            .Rfu6 = QSSHPNET.VBStrToHPStr(Me.Rfu6.PadRight(8), 8)
                        Else
                            .Rfu6 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Rfu7 IsNot Nothing Then
                            ' Rfu7 ends at 564.
                            .Rfu7 = QSSHPNET.VBStrToHPStr(Me.Rfu7.PadRight(8), 8)
                        Else
                            .Rfu7 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Rfu8 IsNot Nothing Then
                            ' Rfu8 ends at 572.
                            .Rfu8 = QSSHPNET.VBStrToHPStr(Me.Rfu8.PadRight(8), 8)
                        Else
                            .Rfu8 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Rfu9 IsNot Nothing Then
                            ' Rfu9 ends at 580.
                            .Rfu9 = QSSHPNET.VBStrToHPStr(Me.Rfu9.PadRight(8), 8)
                        Else
                            .Rfu9 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Rfu10 IsNot Nothing Then
                            ' Rfu10 ends at 588, which matches the branch total given below, so
                            ' any field added to this branch changes that figure.
                            .Rfu10 = QSSHPNET.VBStrToHPStr(Me.Rfu10.PadRight(8), 8)
                        Else
                            ' Even when every Rfu field is Nothing, the nine Else paths still
                            ' request 72 blank characters.
                            .Rfu10 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If


                        ' The widths requested in this branch add up to 588. That is 3+3 for the
                        ' keys, 50 for SuperName, 4+4+4, then 50 account fields of 8 (400), Filler
                        ' 40, AuditId 8, and Rfu2 to Rfu10 at 8 each (72).
                        sCssfOptionString = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The message box waits for the user to dismiss it, and only then is the
                    ' exception raised to the caller.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    ' The new exception carries the original message and stack trace as text only.
                    ' The caught exception is not attached as InnerException, so callers see an
                    ' ApplicationException whatever the original type was.
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else

                ' Any failure here, including indexing a trust array, ends up in the Catch below,
                ' and no string is returned.
                Try
                    ' This is the layout for every format name other than QDBI, including the
                    ' default "HP" and an empty name. The fields of sHPInt are assigned on this
                    ' structure itself, as in the QDBI branch.
                    With Me.sHPInt

                        ' Key is 2 wide here against 3 in the QDBI layout, and it is converted
                        ' with VBStrToHPStr rather than InflateString.
                        If Me.Key IsNot Nothing Then
                            ' Example: Key "7" becomes "7" plus one space. A three-character key
                            ' that fits the QDBI layout is passed here at full length, three
                            ' characters against a width of 2.
                            .Key = QSSHPNET.VBStrToHPStr(Me.Key.PadRight(2), 2)
                        Else
                            ' A Nothing key gives two spaces, and the running total of requested
                            ' widths is 2.
                            .Key = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' CssfDiNo follows Key: 2 wide here, 3 wide in the QDBI layout.
                        If Me.CssfDiNo IsNot Nothing Then
                            ' CssfDiNo brings the running total to 4, two less than the 6 reached
                            ' by the two keys in the QDBI branch.
                            .CssfDiNo = QSSHPNET.VBStrToHPStr(Me.CssfDiNo.PadRight(2), 2)
                        Else
                            .CssfDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.SuperName IsNot Nothing Then
                            ' SuperName ends at 54 here, two less than in the QDBI branch, because
                            ' both keys are one character narrower.
                            .SuperName = QSSHPNET.VBStrToHPStr(Me.SuperName.PadRight(50), 50)
                        Else
                            .SuperName = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        If Me.AreaCode IsNot Nothing Then
                            ' AreaCode ends at 58.
                            .AreaCode = QSSHPNET.VBStrToHPStr(Me.AreaCode.PadRight(4), 4)
                        Else
                            .AreaCode = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.PersNo IsNot Nothing Then
                            ' PersNo ends at 62.
                            .PersNo = QSSHPNET.VBStrToHPStr(Me.PersNo.PadRight(4), 4)
                        Else
                            .PersNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.StrsNo IsNot Nothing Then
                            ' StrsNo ends at 66, where the account fields begin in this layout.
                            .StrsNo = QSSHPNET.VBStrToHPStr(Me.StrsNo.PadRight(4), 4)
                        Else
                            .StrsNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.Cash IsNot Nothing Then
                            ' From Cash on, the account fields have the same order and width as in
                            ' the QDBI branch, and each running total is 2 lower. Cash ends at 74.
                            .Cash = QSSHPNET.VBStrToHPStr(Me.Cash.PadRight(8), 8)
                        Else
                            .Cash = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ApSetup IsNot Nothing Then
                            ' ApSetup ends at 82.
                            .ApSetup = QSSHPNET.VBStrToHPStr(Me.ApSetup.PadRight(8), 8)
                        Else
                            .ApSetup = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ApPaid IsNot Nothing Then
                            ' ApPaid ends at 90. If a conversion throws from here on, the fields
                            ' already assigned keep their new values in sHPInt, and the rest keep
                            ' whatever they held before.
                            .ApPaid = QSSHPNET.VBStrToHPStr(Me.ApPaid.PadRight(8), 8)
                        Else
                            .ApPaid = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ArSetup IsNot Nothing Then
                            ' ArSetup ends at 98.
                            .ArSetup = QSSHPNET.VBStrToHPStr(Me.ArSetup.PadRight(8), 8)
                        Else
                            .ArSetup = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ArPost IsNot Nothing Then
                            .ArPost = QSSHPNET.VBStrToHPStr(Me.ArPost.PadRight(8), 8)
                        Else
                            .ArPost = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.FundBal IsNot Nothing Then
                            ' FundBal ends at 114.
                            .FundBal = QSSHPNET.VBStrToHPStr(Me.FundBal.PadRight(8), 8)
                        Else
                            .FundBal = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.StoresBal IsNot Nothing Then
                            .StoresBal = QSSHPNET.VBStrToHPStr(Me.StoresBal.PadRight(8), 8)
                        Else
                            .StoresBal = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.AppCtl IsNot Nothing Then
                            ' AppCtl ends at 130.
                            .AppCtl = QSSHPNET.VBStrToHPStr(Me.AppCtl.PadRight(8), 8)
                        Else
                            .AppCtl = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.RevCtl IsNot Nothing Then
                            .RevCtl = QSSHPNET.VBStrToHPStr(Me.RevCtl.PadRight(8), 8)
                        Else
                            .RevCtl = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ExpCtl IsNot Nothing Then
                            .ExpCtl = QSSHPNET.VBStrToHPStr(Me.ExpCtl.PadRight(8), 8)
                        Else
                            .ExpCtl = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.IncCtl IsNot Nothing Then
                            .IncCtl = QSSHPNET.VBStrToHPStr(Me.IncCtl.PadRight(8), 8)
                        Else
                            .IncCtl = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.EncCtl IsNot Nothing Then
                            ' EncCtl ends at 162.
                            .EncCtl = QSSHPNET.VBStrToHPStr(Me.EncCtl.PadRight(8), 8)
                        Else
                            .EncCtl = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Stores IsNot Nothing Then
                            .Stores = QSSHPNET.VBStrToHPStr(Me.Stores.PadRight(8), 8)
                        Else
                            .Stores = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ArReserve IsNot Nothing Then
                            .ArReserve = QSSHPNET.VBStrToHPStr(Me.ArReserve.PadRight(8), 8)
                        Else
                            .ArReserve = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.PyLiab IsNot Nothing Then
                            .PyLiab = QSSHPNET.VBStrToHPStr(Me.PyLiab.PadRight(8), 8)
                        Else
                            .PyLiab = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.StoresRcv IsNot Nothing Then
                            ' StoresRcv ends at 194.
                            .StoresRcv = QSSHPNET.VBStrToHPStr(Me.StoresRcv.PadRight(8), 8)
                        Else
                            .StoresRcv = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ApPaidAbate IsNot Nothing Then
                            .ApPaidAbate = QSSHPNET.VBStrToHPStr(Me.ApPaidAbate.PadRight(8), 8)
                        Else
                            .ApPaidAbate = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ArPostAbate IsNot Nothing Then
                            .ArPostAbate = QSSHPNET.VBStrToHPStr(Me.ArPostAbate.PadRight(8), 8)
                        Else
                            .ArPostAbate = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.PayEncRsv IsNot Nothing Then
                            .PayEncRsv = QSSHPNET.VBStrToHPStr(Me.PayEncRsv.PadRight(8), 8)
                        Else
                            .PayEncRsv = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ApyEncRsv IsNot Nothing Then
                            ' ApyEncRsv ends at 226.
                            .ApyEncRsv = QSSHPNET.VBStrToHPStr(Me.ApyEncRsv.PadRight(8), 8)
                        Else
                            .ApyEncRsv = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.UtLiabOb IsNot Nothing Then
                            .UtLiabOb = QSSHPNET.VBStrToHPStr(Me.UtLiabOb.PadRight(8), 8)
                        Else
                            .UtLiabOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.UtLiabSo IsNot Nothing Then
                            .UtLiabSo = QSSHPNET.VBStrToHPStr(Me.UtLiabSo.PadRight(8), 8)
                        Else
                            .UtLiabSo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.RevCash IsNot Nothing Then
                            ' RevCash ends at 250.
                            .RevCash = QSSHPNET.VBStrToHPStr(Me.RevCash.PadRight(8), 8)
                        Else
                            .RevCash = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlRBeg IsNot Nothing Then
                            ' GlRBeg ends at 258. As in the QDBI branch, each half of a range pair
                            ' is blanked or padded without regard to the other.
                            .GlRBeg = QSSHPNET.VBStrToHPStr(Me.GlRBeg.PadRight(8), 8)
                        Else
                            .GlRBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlREnd IsNot Nothing Then
                            .GlREnd = QSSHPNET.VBStrToHPStr(Me.GlREnd.PadRight(8), 8)
                        Else
                            .GlREnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlBeg IsNot Nothing Then
                            .GlBeg = QSSHPNET.VBStrToHPStr(Me.GlBeg.PadRight(8), 8)
                        Else
                            .GlBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlEnd IsNot Nothing Then
                            .GlEnd = QSSHPNET.VBStrToHPStr(Me.GlEnd.PadRight(8), 8)
                        Else
                            .GlEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlABeg IsNot Nothing Then
                            .GlABeg = QSSHPNET.VBStrToHPStr(Me.GlABeg.PadRight(8), 8)
                        Else
                            .GlABeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlAEnd IsNot Nothing Then
                            .GlAEnd = QSSHPNET.VBStrToHPStr(Me.GlAEnd.PadRight(8), 8)
                        Else
                            .GlAEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlLBeg IsNot Nothing Then
                            .GlLBeg = QSSHPNET.VBStrToHPStr(Me.GlLBeg.PadRight(8), 8)
                        Else
                            .GlLBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlLEnd IsNot Nothing Then
                            .GlLEnd = QSSHPNET.VBStrToHPStr(Me.GlLEnd.PadRight(8), 8)
                        Else
                            .GlLEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlWBeg IsNot Nothing Then
                            .GlWBeg = QSSHPNET.VBStrToHPStr(Me.GlWBeg.PadRight(8), 8)
                        Else
                            .GlWBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlWEnd IsNot Nothing Then
                            ' GlWEnd ends at 330.
                            .GlWEnd = QSSHPNET.VBStrToHPStr(Me.GlWEnd.PadRight(8), 8)
                        Else
                            .GlWEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.IncBeg IsNot Nothing Then
                            .IncBeg = QSSHPNET.VBStrToHPStr(Me.IncBeg.PadRight(8), 8)
                        Else
                            .IncBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.IncEnd IsNot Nothing Then
                            .IncEnd = QSSHPNET.VBStrToHPStr(Me.IncEnd.PadRight(8), 8)
                        Else
                            .IncEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ExpBeg IsNot Nothing Then
                            .ExpBeg = QSSHPNET.VBStrToHPStr(Me.ExpBeg.PadRight(8), 8)
                        Else
                            .ExpBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ExpEnd IsNot Nothing Then
                            .ExpEnd = QSSHPNET.VBStrToHPStr(Me.ExpEnd.PadRight(8), 8)
                        Else
                            .ExpEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.PayBeg IsNot Nothing Then
                            .PayBeg = QSSHPNET.VBStrToHPStr(Me.PayBeg.PadRight(8), 8)
                        Else
                            .PayBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.PayEnd IsNot Nothing Then
                            ' PayEnd ends at 378.
                            .PayEnd = QSSHPNET.VBStrToHPStr(Me.PayEnd.PadRight(8), 8)
                        Else
                            .PayEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ApTrBeg IsNot Nothing Then
                            .ApTrBeg = QSSHPNET.VBStrToHPStr(Me.ApTrBeg.PadRight(8), 8)
                        Else
                            .ApTrBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ApTrEnd IsNot Nothing Then
                            .ApTrEnd = QSSHPNET.VBStrToHPStr(Me.ApTrEnd.PadRight(8), 8)
                        Else
                            .ApTrEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.BenBeg IsNot Nothing Then
                            .BenBeg = QSSHPNET.VBStrToHPStr(Me.BenBeg.PadRight(8), 8)
                        Else
                            .BenBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.BenEnd IsNot Nothing Then
                            .BenEnd = QSSHPNET.VBStrToHPStr(Me.BenEnd.PadRight(8), 8)
                        Else
                            .BenEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlBcBeg IsNot Nothing Then
                            .GlBcBeg = QSSHPNET.VBStrToHPStr(Me.GlBcBeg.PadRight(8), 8)
                        Else
                            .GlBcBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlBcEnd IsNot Nothing Then
                            ' GlBcEnd ends at 426.
                            .GlBcEnd = QSSHPNET.VBStrToHPStr(Me.GlBcEnd.PadRight(8), 8)
                        Else
                            .GlBcEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlAcBeg IsNot Nothing Then
                            .GlAcBeg = QSSHPNET.VBStrToHPStr(Me.GlAcBeg.PadRight(8), 8)
                        Else
                            .GlAcBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlAcEnd IsNot Nothing Then
                            .GlAcEnd = QSSHPNET.VBStrToHPStr(Me.GlAcEnd.PadRight(8), 8)
                        Else
                            .GlAcEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlNoBeg IsNot Nothing Then
                            .GlNoBeg = QSSHPNET.VBStrToHPStr(Me.GlNoBeg.PadRight(8), 8)
                        Else
                            .GlNoBeg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlNoEnd IsNot Nothing Then
                            .GlNoEnd = QSSHPNET.VBStrToHPStr(Me.GlNoEnd.PadRight(8), 8)
                        Else
                            .GlNoEnd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.PayAccrual IsNot Nothing Then
                            ' PayAccrual ends at 466, which is 66 plus 400, and the trust tables
                            ' start after it.
                            .PayAccrual = QSSHPNET.VBStrToHPStr(Me.PayAccrual.PadRight(8), 8)
                        Else
                            .PayAccrual = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' TrustFund, TrustCdCtl, TrustSubfund and TrustLiabOb are read at indexes
                        ' 0 to 19 into fields numbered 1 to 20, so index 0 goes to TrustFund_1 and
                        ' index 19 to TrustFund_20. If one of these arrays is Nothing or has fewer
                        ' than 20 entries, the indexing throws and the Catch below reports it. A
                        ' Nothing entry inside an array is only blanked.
                        If Me.TrustFund(0) IsNot Nothing Then
                            ' TrustFund_1 ends at 474. Example: TrustFund(0) "T100" is placed in
                            ' TrustFund_1 as "T100" followed by four spaces.
                            .TrustFund_1 = QSSHPNET.VBStrToHPStr(Me.TrustFund(0).PadRight(8), 8)
                        Else
                            ' A Nothing first entry is blanked, and TrustFund(1) is still read
                            ' next, so gaps inside the array do not shift later entries into
                            ' earlier fields.
                            .TrustFund_1 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(1) IsNot Nothing Then
                            .TrustFund_2 = QSSHPNET.VBStrToHPStr(Me.TrustFund(1).PadRight(8), 8)
                        Else
                            .TrustFund_2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(2) IsNot Nothing Then
                            .TrustFund_3 = QSSHPNET.VBStrToHPStr(Me.TrustFund(2).PadRight(8), 8)
                        Else
                            .TrustFund_3 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(3) IsNot Nothing Then
                            .TrustFund_4 = QSSHPNET.VBStrToHPStr(Me.TrustFund(3).PadRight(8), 8)
                        Else
                            .TrustFund_4 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(4) IsNot Nothing Then
                            .TrustFund_5 = QSSHPNET.VBStrToHPStr(Me.TrustFund(4).PadRight(8), 8)
                        Else
                            .TrustFund_5 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(5) IsNot Nothing Then
                            ' TrustFund(5) fills TrustFund_6, and the running total reaches 514.
                            .TrustFund_6 = QSSHPNET.VBStrToHPStr(Me.TrustFund(5).PadRight(8), 8)
                        Else
                            .TrustFund_6 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(6) IsNot Nothing Then
                            .TrustFund_7 = QSSHPNET.VBStrToHPStr(Me.TrustFund(6).PadRight(8), 8)
                        Else
                            .TrustFund_7 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(7) IsNot Nothing Then
                            .TrustFund_8 = QSSHPNET.VBStrToHPStr(Me.TrustFund(7).PadRight(8), 8)
                        Else
                            .TrustFund_8 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(8) IsNot Nothing Then
                            .TrustFund_9 = QSSHPNET.VBStrToHPStr(Me.TrustFund(8).PadRight(8), 8)
                        Else
                            .TrustFund_9 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(9) IsNot Nothing Then
                            ' TrustFund(9) fills TrustFund_10, and the running total reaches 546.
                            .TrustFund_10 = QSSHPNET.VBStrToHPStr(Me.TrustFund(9).PadRight(8), 8)
                        Else
                            .TrustFund_10 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(10) IsNot Nothing Then
                            ' Index 10 is the first entry past a ten-element array. With only ten
                            ' entries, the read here throws after TrustFund_1 to TrustFund_10 have
                            ' already been written into sHPInt.
                            .TrustFund_11 = QSSHPNET.VBStrToHPStr(Me.TrustFund(10).PadRight(8), 8)
                        Else
                            .TrustFund_11 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(11) IsNot Nothing Then
                            .TrustFund_12 = QSSHPNET.VBStrToHPStr(Me.TrustFund(11).PadRight(8), 8)
                        Else
                            .TrustFund_12 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(12) IsNot Nothing Then
                            .TrustFund_13 = QSSHPNET.VBStrToHPStr(Me.TrustFund(12).PadRight(8), 8)
                        Else
                            .TrustFund_13 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(13) IsNot Nothing Then
                            .TrustFund_14 = QSSHPNET.VBStrToHPStr(Me.TrustFund(13).PadRight(8), 8)
                        Else
                            .TrustFund_14 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(14) IsNot Nothing Then
                            .TrustFund_15 = QSSHPNET.VBStrToHPStr(Me.TrustFund(14).PadRight(8), 8)
                        Else
                            .TrustFund_15 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(15) IsNot Nothing Then
                            ' TrustFund(15) fills TrustFund_16, and the running total reaches 594.
                            .TrustFund_16 = QSSHPNET.VBStrToHPStr(Me.TrustFund(15).PadRight(8), 8)
                        Else
                            .TrustFund_16 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(16) IsNot Nothing Then
                            .TrustFund_17 = QSSHPNET.VBStrToHPStr(Me.TrustFund(16).PadRight(8), 8)
                        Else
                            .TrustFund_17 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(17) IsNot Nothing Then
                            .TrustFund_18 = QSSHPNET.VBStrToHPStr(Me.TrustFund(17).PadRight(8), 8)
                        Else
                            .TrustFund_18 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(18) IsNot Nothing Then
                            .TrustFund_19 = QSSHPNET.VBStrToHPStr(Me.TrustFund(18).PadRight(8), 8)
                        Else
                            .TrustFund_19 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustFund(19) IsNot Nothing Then
                            ' TrustFund(19) fills TrustFund_20, and the running total reaches 626.
                            ' Entries at index 20 or above are never read, so they never reach the
                            ' record.
                            .TrustFund_20 = QSSHPNET.VBStrToHPStr(Me.TrustFund(19).PadRight(8), 8)
                        Else
                            .TrustFund_20 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Trust control codes are 1 character wide. A Nothing entry becomes a
                        ' single space. A longer string is passed on at full length, because
                        ' PadRight(1) never shortens.
                        If Me.TrustCdCtl(0) IsNot Nothing Then
                            ' Example: TrustCdCtl(0) "Y" is passed as "Y" with width 1, and the
                            ' running total reaches 627.
                            .TrustCdCtl_1 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(0).PadRight(1), 1)
                        Else
                            ' A Nothing code gives one space, so every trust code position is
                            ' still requested even when it is unset.
                            .TrustCdCtl_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(1) IsNot Nothing Then
                            .TrustCdCtl_2 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(1).PadRight(1), 1)
                        Else
                            .TrustCdCtl_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(2) IsNot Nothing Then
                            .TrustCdCtl_3 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(2).PadRight(1), 1)
                        Else
                            .TrustCdCtl_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(3) IsNot Nothing Then
                            .TrustCdCtl_4 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(3).PadRight(1), 1)
                        Else
                            .TrustCdCtl_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(4) IsNot Nothing Then
                            .TrustCdCtl_5 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(4).PadRight(1), 1)
                        Else
                            .TrustCdCtl_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(5) IsNot Nothing Then
                            .TrustCdCtl_6 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(5).PadRight(1), 1)
                        Else
                            .TrustCdCtl_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(6) IsNot Nothing Then
                            .TrustCdCtl_7 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(6).PadRight(1), 1)
                        Else
                            .TrustCdCtl_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(7) IsNot Nothing Then
                            .TrustCdCtl_8 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(7).PadRight(1), 1)
                        Else
                            .TrustCdCtl_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(8) IsNot Nothing Then
                            .TrustCdCtl_9 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(8).PadRight(1), 1)
                        Else
                            .TrustCdCtl_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(9) IsNot Nothing Then
                            ' TrustCdCtl(9) fills TrustCdCtl_10, and the running total reaches
                            ' 636.
                            .TrustCdCtl_10 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(9).PadRight(1), 1)
                        Else
                            .TrustCdCtl_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(10) IsNot Nothing Then
                            .TrustCdCtl_11 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(10).PadRight(1), 1)
                        Else
                            .TrustCdCtl_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(11) IsNot Nothing Then
                            .TrustCdCtl_12 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(11).PadRight(1), 1)
                        Else
                            .TrustCdCtl_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(12) IsNot Nothing Then
                            .TrustCdCtl_13 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(12).PadRight(1), 1)
                        Else
                            .TrustCdCtl_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(13) IsNot Nothing Then
                            .TrustCdCtl_14 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(13).PadRight(1), 1)
                        Else
                            .TrustCdCtl_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(14) IsNot Nothing Then
                            .TrustCdCtl_15 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(14).PadRight(1), 1)
                        Else
                            .TrustCdCtl_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(15) IsNot Nothing Then
                            .TrustCdCtl_16 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(15).PadRight(1), 1)
                        Else
                            .TrustCdCtl_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(16) IsNot Nothing Then
                            .TrustCdCtl_17 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(16).PadRight(1), 1)
                        Else
                            .TrustCdCtl_17 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(17) IsNot Nothing Then
                            .TrustCdCtl_18 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(17).PadRight(1), 1)
                        Else
                            .TrustCdCtl_18 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(18) IsNot Nothing Then
                            .TrustCdCtl_19 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(18).PadRight(1), 1)
                        Else
                            .TrustCdCtl_19 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.TrustCdCtl(19) IsNot Nothing Then
                            ' TrustCdCtl(19) fills TrustCdCtl_20, and the running total reaches
                            ' 646. The whole code table requests 20 characters, against 160 for
                            ' each 8-wide trust table.
                            .TrustCdCtl_20 = QSSHPNET.VBStrToHPStr(Me.TrustCdCtl(19).PadRight(1), 1)
                        Else
                            .TrustCdCtl_20 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' TrustSubfund follows the same pattern as TrustFund: 20 entries, each 8
                        ' wide, index 0 to field _1.
                        If Me.TrustSubfund(0) IsNot Nothing Then
                            ' TrustSubfund(0) fills TrustSubfund_1, and the running total reaches
                            ' 654.
                            .TrustSubfund_1 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(0).PadRight(8), 8)
                        Else
                            .TrustSubfund_1 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(1) IsNot Nothing Then
                            .TrustSubfund_2 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(1).PadRight(8), 8)
                        Else
                            .TrustSubfund_2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(2) IsNot Nothing Then
                            .TrustSubfund_3 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(2).PadRight(8), 8)
                        Else
                            .TrustSubfund_3 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(3) IsNot Nothing Then
                            .TrustSubfund_4 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(3).PadRight(8), 8)
                        Else
                            .TrustSubfund_4 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(4) IsNot Nothing Then
                            .TrustSubfund_5 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(4).PadRight(8), 8)
                        Else
                            .TrustSubfund_5 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(5) IsNot Nothing Then
                            .TrustSubfund_6 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(5).PadRight(8), 8)
                        Else
                            .TrustSubfund_6 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(6) IsNot Nothing Then
                            .TrustSubfund_7 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(6).PadRight(8), 8)
                        Else
                            .TrustSubfund_7 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(7) IsNot Nothing Then
                            .TrustSubfund_8 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(7).PadRight(8), 8)
                        Else
                            .TrustSubfund_8 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(8) IsNot Nothing Then
                            .TrustSubfund_9 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(8).PadRight(8), 8)
                        Else
                            .TrustSubfund_9 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(9) IsNot Nothing Then
                            ' TrustSubfund(9) fills TrustSubfund_10, and the running total reaches
                            ' 726.
                            .TrustSubfund_10 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(9).PadRight(8), 8)
                        Else
                            .TrustSubfund_10 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(10) IsNot Nothing Then
                            .TrustSubfund_11 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(10).PadRight(8), 8)
                        Else
                            .TrustSubfund_11 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(11) IsNot Nothing Then
                            .TrustSubfund_12 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(11).PadRight(8), 8)
                        Else
                            .TrustSubfund_12 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(12) IsNot Nothing Then
                            .TrustSubfund_13 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(12).PadRight(8), 8)
                        Else
                            .TrustSubfund_13 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(13) IsNot Nothing Then
                            .TrustSubfund_14 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(13).PadRight(8), 8)
                        Else
                            .TrustSubfund_14 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(14) IsNot Nothing Then
                            .TrustSubfund_15 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(14).PadRight(8), 8)
                        Else
                            .TrustSubfund_15 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(15) IsNot Nothing Then
                            .TrustSubfund_16 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(15).PadRight(8), 8)
                        Else
                            .TrustSubfund_16 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(16) IsNot Nothing Then
                            .TrustSubfund_17 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(16).PadRight(8), 8)
                        Else
                            .TrustSubfund_17 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(17) IsNot Nothing Then
                            .TrustSubfund_18 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(17).PadRight(8), 8)
                        Else
                            .TrustSubfund_18 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(18) IsNot Nothing Then
                            .TrustSubfund_19 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(18).PadRight(8), 8)
                        Else
                            .TrustSubfund_19 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustSubfund(19) IsNot Nothing Then
                            ' TrustSubfund(19) fills TrustSubfund_20, and the running total
                            ' reaches 806.
                            .TrustSubfund_20 = QSSHPNET.VBStrToHPStr(Me.TrustSubfund(19).PadRight(8), 8)
                        Else
                            .TrustSubfund_20 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' TrustLiabOb follows the same pattern: 20 entries, each 8 wide, index 0
                        ' to field _1.
                        If Me.TrustLiabOb(0) IsNot Nothing Then
                            ' TrustLiabOb(0) fills TrustLiabOb_1, and the running total reaches
                            ' 814. This table is read only after the other three have each been
                            ' indexed 20 times. A short TrustLiabOb therefore fails after
                            ' TrustFund, TrustCdCtl and TrustSubfund are already written into
                            ' sHPInt.
                            .TrustLiabOb_1 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(0).PadRight(8), 8)
                        Else
                            .TrustLiabOb_1 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(1) IsNot Nothing Then
                            .TrustLiabOb_2 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(1).PadRight(8), 8)
                        Else
                            .TrustLiabOb_2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(2) IsNot Nothing Then
                            .TrustLiabOb_3 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(2).PadRight(8), 8)
                        Else
                            .TrustLiabOb_3 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(3) IsNot Nothing Then
                            .TrustLiabOb_4 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(3).PadRight(8), 8)
                        Else
                            .TrustLiabOb_4 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(4) IsNot Nothing Then
                            .TrustLiabOb_5 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(4).PadRight(8), 8)
                        Else
                            .TrustLiabOb_5 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(5) IsNot Nothing Then
                            .TrustLiabOb_6 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(5).PadRight(8), 8)
                        Else
                            .TrustLiabOb_6 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(6) IsNot Nothing Then
                            .TrustLiabOb_7 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(6).PadRight(8), 8)
                        Else
                            .TrustLiabOb_7 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(7) IsNot Nothing Then
                            .TrustLiabOb_8 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(7).PadRight(8), 8)
                        Else
                            .TrustLiabOb_8 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(8) IsNot Nothing Then
                            .TrustLiabOb_9 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(8).PadRight(8), 8)
                        Else
                            .TrustLiabOb_9 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(9) IsNot Nothing Then
                            ' TrustLiabOb(9) fills TrustLiabOb_10, and the running total reaches
                            ' 886.
                            .TrustLiabOb_10 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(9).PadRight(8), 8)
                        Else
                            .TrustLiabOb_10 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(10) IsNot Nothing Then
                            .TrustLiabOb_11 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(10).PadRight(8), 8)
                        Else
                            .TrustLiabOb_11 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(11) IsNot Nothing Then
                            .TrustLiabOb_12 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(11).PadRight(8), 8)
                        Else
                            .TrustLiabOb_12 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(12) IsNot Nothing Then
                            .TrustLiabOb_13 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(12).PadRight(8), 8)
                        Else
                            .TrustLiabOb_13 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(13) IsNot Nothing Then
                            .TrustLiabOb_14 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(13).PadRight(8), 8)
                        Else
                            .TrustLiabOb_14 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(14) IsNot Nothing Then
                            .TrustLiabOb_15 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(14).PadRight(8), 8)
                        Else
                            .TrustLiabOb_15 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(15) IsNot Nothing Then
                            .TrustLiabOb_16 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(15).PadRight(8), 8)
                        Else
                            .TrustLiabOb_16 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(16) IsNot Nothing Then
                            .TrustLiabOb_17 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(16).PadRight(8), 8)
                        Else
                            .TrustLiabOb_17 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(17) IsNot Nothing Then
                            .TrustLiabOb_18 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(17).PadRight(8), 8)
                        Else
                            .TrustLiabOb_18 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(18) IsNot Nothing Then
                            .TrustLiabOb_19 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(18).PadRight(8), 8)
                        Else
                            .TrustLiabOb_19 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TrustLiabOb(19) IsNot Nothing Then
                            ' TrustLiabOb(19) fills TrustLiabOb_20, and the running total reaches
                            ' 966, which is 466 plus the 500 characters of the four trust tables.
                            .TrustLiabOb_20 = QSSHPNET.VBStrToHPStr(Me.TrustLiabOb(19).PadRight(8), 8)
                        Else
                            .TrustLiabOb_20 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Filler is 40 wide in both layouts.
                        If Me.Filler IsNot Nothing Then
                            ' Filler brings the running total to 1006. Example: a Filler holding
                            ' "X" is sent as "X" followed by 39 spaces, as in the QDBI branch.
                            .Filler = QSSHPNET.VBStrToHPStr(Me.Filler.PadRight(40), 40)
                        Else
                            .Filler = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If
                        ' AuditId is 4 wide here against 8 in the QDBI layout, so the same value
                        ' can be cut to fewer characters of padding room in this layout.
                        If Me.AuditId IsNot Nothing Then
                            ' Example: "AB12" exactly fills the width of 4, and the running total
                            ' reaches 1010. "AB12345" is passed at its full seven characters, and
                            ' VBStrToHPStr decides what becomes of the three beyond the width.
                            .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4)
                        Else
                            ' A Nothing AuditId gives four spaces here, half of the eight it
                            ' receives in the QDBI layout.
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' The widths requested in this branch add up to 1010. That is 2+2 for the
                        ' keys, 50, 4+4+4, and 50 account fields of 8 (400). Then come the four
                        ' trust tables of 20 entries at widths 8, 1, 8 and 8 (160+20+160+160),
                        ' Filler 40 and AuditId 4.
                        sCssfOptionString = sHPInt.AsString

                    End With
                Catch ex As Exception
                    ' The report text is the same in both branches, so it does not say which
                    ' layout was being built when the error occurred.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    ' As in the QDBI branch, only the message and stack trace text of the original
                    ' error are passed on.
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

            ' This is reached only after one branch has finished without error.
            Return sCssfOptionString

        End Function

	End Structure
	
End Class
