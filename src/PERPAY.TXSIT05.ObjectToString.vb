' Exposes the TXSIT05 record through the IMasterfileRetriever interface by routing text conversion
' both ways to the structure's own AsString and FromString members, with the caller's
' DataFormatString passed through unchanged. It also declares a private nested structure,
' HPStruct, that describes a fixed-width character record whose declared widths add up to 594
' characters. That record is an 84-character block of single fields followed by five groups of 30
' numbered fields. Every field is a Char array whose marshalled width is fixed by a ByValArray
' SizeConst, so a field's offset is the sum of the widths declared before it. Because HPStruct is
' Private, only code inside TXSIT05 can reach it.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices

Partial Public Class PERPAY


    Partial Public Structure TXSIT05 : Implements IMasterfileRetriever

        ''' <summary>
        ''' The result comes from AsString on this structure value, given the same DataFormatString.
        ''' Because TXSIT05 is a structure, a call made through an IMasterfileRetriever reference
        ''' runs against the boxed copy that the reference holds, not against any separate variable
        ''' the value was copied from. Using the same DataFormatString here and in StringToObject
        ''' keeps both directions of conversion working from one format.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses by handing both the text and the format to FromString and returning whatever it
        ''' produces, typed as the interface. If FromString yields a TXSIT05 value, returning it as
        ''' IMasterfileRetriever boxes it, so later changes made through the returned reference do
        ''' not reach any other copy of the structure.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Each SizeConst fixes how many characters the marshaller copies for the array below
            ''' it, so the declared widths, not the lengths of the managed arrays, set the record
            ''' layout. Under sequential layout, the default for a Visual Basic structure, fields
            ''' follow declaration order, so moving a field or changing a width shifts the offset of
            ''' every later field. These first three fields take 4 characters each, at offsets 0, 4
            ''' and 8, and form a 12-character lead-in.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05EffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05AuditId() As Char

            ''' <summary>
            ''' This 30-character field is the widest single field in the record, covering offsets
            ''' 12 through 41. Widening or narrowing it moves every later offset by the same amount.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Txsit05Comment() As Char

            ''' <summary>
            ''' These two characters sit at offsets 42 and 43, bringing the running total to 44
            ''' before the LowInc fields begin.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05SupRate() As Char

            ''' <summary>
            ''' The four LowInc fields, suffixed S, M1, M2 and H, are 4 characters each at offsets
            ''' 44, 48, 52 and 56. Together they form a 16-character run that ends at 60.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05LowIncS() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05LowIncM1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05LowIncM2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05LowIncH() As Char
            ''' <summary>
            ''' This single 4-character field occupies offsets 60 through 63, between the LowInc and
            ''' StdDed runs.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05EstDed() As Char
            ''' <summary>
            ''' The four StdDed fields use the same S, M1, M2 and H suffixes and the same
            ''' 4-character width as the LowInc run, at offsets 64, 68, 72 and 76, ending at 80.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05StdDedS() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05StdDedM1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05StdDedM2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05StdDedH() As Char
            ''' <summary>
            ''' This last field of the header block covers offsets 80 through 83. The header totals
            ''' 12 + 30 + 2 + 16 + 4 + 16 + 4 = 84 characters, and the numbered groups start there.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxCredit() As Char
            ''' <summary>
            ''' Thirty one-character fields start here. Each is still an array marshalled by
            ''' SizeConst rather than a plain Char, so it is handled like every other field. MStat_n
            ''' sits at offset 83 + n; for example, MStat_1 is at 84 and MStat_30 at 113, so the
            ''' group ends at 114.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_9() As Char
            ''' <summary>
            ''' The suffix numbering runs without gaps from 1 to 30 in this group and in the Over,
            ''' NotOver, TaxBase and TaxPct groups. Entries sharing a suffix are therefore spread
            ''' across five separate blocks rather than stored next to each other.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txsit05MStat_30() As Char
            ''' <summary>
            ''' Thirty 5-character fields begin at 114. Over_n starts at 114 + 5 × (n − 1); for
            ''' example, Over_10 is at 159 and Over_30 at 259. The group spans 150 characters and
            ''' ends at 264.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_15() As Char
            ''' <summary>
            ''' Over_16 falls at 114 + 5 × 15 = 189, halfway through the group.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05Over_30() As Char
            ''' <summary>
            ''' The NotOver fields have the same 5-character width and count as the Over fields.
            ''' They start at 264, so NotOver_n sits exactly 150 characters after Over_n; for
            ''' example, NotOver_30 is at 409 and the group ends at 414.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit05NotOver_30() As Char
            ''' <summary>
            ''' Thirty 4-character fields begin at 414. TaxBase_n starts at 414 + 4 × (n − 1); for
            ''' example, TaxBase_15 is at 470 and TaxBase_30 at 530. The group covers 120 characters
            ''' and ends at 534.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit05TaxBase_30() As Char
            ''' <summary>
            ''' Thirty 2-character fields begin at 534. TaxPct_n starts at 534 + 2 × (n − 1); for
            ''' example, TaxPct_1 is at 534 and TaxPct_30 at 592.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_29() As Char
            ''' <summary>
            ''' This final field ends the record at 594 characters. As a check, the 84-character
            ''' header plus 30 × (1 + 5 + 5 + 4 + 2) = 30 × 17 = 510 gives 594. Changing the width
            ''' of one numbered group across all 30 of its entries changes the total by thirty times
            ''' that difference.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit05TaxPct_30() As Char
        End Structure

    End Structure


End Class
