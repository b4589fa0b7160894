Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Partial Public Class PERPAY

    Partial Public Structure TXFIT00
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct

            ''' <summary>
            ''' HPStruct is a fixed-width character record. Every field is a Char array marshaled
            ''' inline as exactly SizeConst characters, with no delimiters and no length prefixes. A
            ''' Visual Basic Structure with no StructLayout attribute uses sequential layout, so
            ''' fields are marshaled in declaration order. Each field's position is therefore the
            ''' sum of the widths of all fields declared above it, and the widths here add up to
            ''' 2376 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00EffDate() As Char

            ''' <summary>
            ''' AuditDate is at positions 4 to 7.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00AuditDate() As Char

            ''' <summary>
            ''' AuditId is at positions 8 to 11.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00AuditId() As Char

            ''' <summary>
            ''' Comment is the widest single field here. It holds 30 characters at positions 12 to
            ''' 41, so longer text cannot be stored, and shorter text must still fill a 30-element
            ''' array.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Txfit00Comment() As Char

            ''' <summary>
            ''' SupRate is at positions 42 and 43. It closes a 44-character block: 4 + 4 + 4 + 30 +
            ''' 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00SupRate() As Char

            '   Ws section
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00WhAllow() As Char

            ''' <summary>
            ''' The EicA group is 5 + 5 + 4 + 2 + 2 = 18 characters. EicAMin is at positions 48 to
            ''' 52, and the group ends at 65.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00EicAMin() As Char

            ''' <summary>
            ''' EicAMax is at positions 53 to 57.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00EicAMax() As Char

            ''' <summary>
            ''' EicAMaxAmt is 4 wide, one less than EicAMin and EicAMax, at positions 58 to 61.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00EicAMaxAmt() As Char

            ''' <summary>
            ''' EicAMinPct is at positions 62 and 63.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00EicAMinPct() As Char

            ''' <summary>
            ''' EicAMaxPct is at positions 64 and 65.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00EicAMaxPct() As Char

            ''' <summary>
            ''' The EicB group has the same widths as EicA and takes positions 66 to 83. EicBMin is
            ''' at 66 to 70.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00EicBMin() As Char

            ''' <summary>
            ''' EicBMax is at positions 71 to 75.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00EicBMax() As Char

            ''' <summary>
            ''' EicBMaxAmt is at positions 76 to 79.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00EicBMaxAmt() As Char

            ''' <summary>
            ''' EicBMinPct is at positions 80 and 81.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00EicBMinPct() As Char

            ''' <summary>
            ''' EicBMaxPct is at positions 82 and 83. The field after it starts at 84.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00EicBMaxPct() As Char

            '   WC Section
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit002020MAdjust() As Char

            ''' <summary>
            ''' 2020SAdjust is at positions 89 to 93, straight after the 5-character 2020MAdjust at
            ''' 84 to 88.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit002020SAdjust() As Char

            ''' <summary>
            ''' The MStat run is 30 single-character fields at positions 94 to 123, with MStat_n at
            ''' 93 + n. Every 30-entry run in this table has the same count, so the _n suffix gives
            ''' matching positions across MStat, Over, NotOver, TaxBase and TaxPct. Keep the counts
            ''' equal when editing one of them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_1() As Char

            ''' <summary>
            ''' MStat_2 is at position 95. Each MStat entry is a one-element Char array rather than
            ''' a plain Char, so it carries the same ByValArray attribute as every wider field and
            ''' takes exactly one position. Raising this SizeConst to 2 would push Over_1 from 124
            ''' to 125 and move every later field by one.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_4() As Char

            ''' <summary>
            ''' MStat_5 is at position 98. Its same-index partners are Over_5 at 144 to 148,
            ''' NotOver_5 at 294 to 298, TaxBase_5 at 440 to 443 and TaxPct_5 at 552 and 553.
            ''' Reading entry 5 of the first table means taking those five slices together.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_9() As Char

            ''' <summary>
            ''' MStat_10 sits at 103. Every MStat entry is one character wide, so a position p from
            ''' 94 to 123 maps straight back to MStat_(p − 93). For example, position 110 is
            ''' MStat_17.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_14() As Char

            ''' <summary>
            ''' MStat_15 is at 108, halfway through the run. Removing any one MStat declaration
            ''' would move Over_1 back to 123 and shift every later field by one position, so code
            ''' that slices by fixed offsets would read each later field one character early.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_19() As Char

            ''' <summary>
            ''' MStat_20 is at 113. Its partners are Over_20 at 219 to 223, NotOver_20 at 369 to
            ''' 373, TaxBase_20 at 500 to 503 and TaxPct_20 at 582 and 583.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_24() As Char

            ''' <summary>
            ''' MStat_25 is at 118, five entries before the run closes at 123.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_28() As Char

            ''' <summary>
            ''' MStat_29 is at 122, the second-to-last single-character entry. The whole MStat run
            ''' contributes 30 characters, 94 through 123, to the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_29() As Char

            ''' <summary>
            ''' MStat_30 is at position 123. Over_1 starts at 124.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_30() As Char

            ''' <summary>
            ''' The numbered suffixes are separate fields, not an array. To add a 31st entry you
            ''' must declare a new field at the end of its run, and that moves every later run. The
            ''' 30 Over fields are 5 characters each and take positions 124 to 273. Over_n starts at
            ''' 124 + 5 × (n − 1), so Over_10 is at 169 to 173.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_1() As Char

            ''' <summary>
            ''' Over_2 is at 129 to 133. The Over run begins directly after MStat_30 with nothing
            ''' between them, so Over_1 starts at 124 and each later entry starts five positions
            ''' after the one before.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_10() As Char

            ''' <summary>
            ''' Over_11 is at 174 to 178. To find the Over entry that holds a position p from 124 to
            ''' 273, take (p − 124) / 5 rounded down and add 1. For p = 200 that is 76 / 5 = 15,
            ''' plus 1, so Over_16, which spans 199 to 203.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_14() As Char

            ''' <summary>
            ''' Over_15 is at 194 to 198. Widening every Over entry from 5 to 6 characters would add
            ''' 30 characters to the record, move NotOver_1 from 274 to 304 and raise the total from
            ''' 2376 to 2406.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_19() As Char

            ''' <summary>
            ''' Over_20 is at 219 to 223, the second slice of the entry-20 group whose other parts
            ''' are listed at MStat_20.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_28() As Char

            ''' <summary>
            ''' Over_29 is at 264 to 268, just before Over_30 closes the 150-character run at 273.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_29() As Char

            ''' <summary>
            ''' Over_30 is at positions 269 to 273.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Over_30() As Char

            ''' <summary>
            ''' The NotOver entries are 5 characters each and take positions 274 to 423. NotOver_n
            ''' starts at 274 + 5 × (n − 1), so NotOver_30 is at 419 to 423.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_1() As Char

            ''' <summary>
            ''' NotOver_2 is at 279 to 283. Over and NotOver have the same width and count, so
            ''' NotOver_n always starts exactly 150 positions after Over_n: 129 + 150 = 279.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_9() As Char

            ''' <summary>
            ''' NotOver_10 is at 319 to 323, which is 150 after Over_10.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_14() As Char

            ''' <summary>
            ''' NotOver_15 is at 344 to 348. Position 350 belongs to NotOver_16, because (350 − 274)
            ''' / 5 rounded down is 15, plus 1 gives 16, and NotOver_16 spans 349 to 353.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_19() As Char

            ''' <summary>
            ''' NotOver_20 is at 369 to 373.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_28() As Char

            ''' <summary>
            ''' NotOver_29 is at 414 to 418. It is the 150-character length of this run, 30 × 5,
            ''' that places TaxBase_1 at 424.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_29() As Char

            ''' <summary>
            ''' NotOver_30 ends at 423. TaxBase_1 starts at 424.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NotOver_30() As Char

            ''' <summary>
            ''' TaxBase entries are 4 characters wide, one less than Over and NotOver, so offsets
            ''' cannot be copied from the runs above. The 30 entries take 120 characters, from 424
            ''' to 543. TaxBase_n starts at 424 + 4 × (n − 1), so TaxBase_30 is at 540 to 543.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_1() As Char

            ''' <summary>
            ''' TaxBase_2 is at 428 to 431. Here each entry starts four positions after the one
            ''' before, so the fixed 150-position step that links Over_n to NotOver_n does not carry
            ''' over to TaxBase_n.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_9() As Char

            ''' <summary>
            ''' TaxBase_10 is at 460 to 463. Position 500 maps back to TaxBase_20, since (500 − 424)
            ''' / 4 is exactly 19, plus 1 gives 20, and TaxBase_20 starts right at 500.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_14() As Char

            ''' <summary>
            ''' TaxBase_15 is at 480 to 483. Widening this run to the 5 characters used by WSTaxBase
            ''' would add 30 characters and move TaxPct_1 from 544 to 574 and NeicFlag from 604 to
            ''' 634.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_19() As Char

            ''' <summary>
            ''' TaxBase_20 is at 500 to 503.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_28() As Char

            ''' <summary>
            ''' TaxBase_29 is at 536 to 539.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_29() As Char

            ''' <summary>
            ''' TaxBase_30 is at positions 540 to 543.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxBase_30() As Char

            ''' <summary>
            ''' The TaxPct entries are 2 characters each. The 30 entries take 60 characters, from
            ''' 544 to 603, and TaxPct_n starts at 544 + 2 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_1() As Char

            ''' <summary>
            ''' TaxPct_2 is at 546 and 547. At 2 characters per entry the whole run is only 60
            ''' characters wide, the narrowest of the 30-entry runs except MStat.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_9() As Char

            ''' <summary>
            ''' TaxPct_10 is at 562 and 563. Position 575 falls in TaxPct_16, since (575 − 544) / 2
            ''' rounded down is 15, plus 1 gives 16, and TaxPct_16 covers 574 and 575.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_14() As Char

            ''' <summary>
            ''' TaxPct_15 is at 572 and 573. Changing this run to the 4-character width of WSTaxPct
            ''' would add 60 characters and move NeicFlag from 604 to 664, with the Neic, Nra, WS
            ''' and WC sections shifted by the same amount.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_19() As Char

            ''' <summary>
            ''' TaxPct_20 is at 582 and 583, the last slice of entry 20 in the first table.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_28() As Char

            ''' <summary>
            ''' TaxPct_29 is at 600 and 601. The first 30-entry table, from MStat_1 through
            ''' TaxPct_30, spans 30 + 150 + 150 + 120 + 60 = 510 characters, from 94 to 603.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_29() As Char

            ''' <summary>
            ''' TaxPct_30 is at positions 602 and 603.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00TaxPct_30() As Char

            ''' <summary>
            ''' NeicFlag is at positions 604 and 605, straight after the last TaxPct entry.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00NeicFlag() As Char

            ''' <summary>
            ''' Each Neic group is 5 + 5 + 4 + 4 + 4 = 22 characters. The MinPct and MaxPct fields
            ''' here are 4 wide, while the matching Eic fields above are 2 wide, so the two layouts
            ''' are not interchangeable. Group A takes positions 606 to 627.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NeicAMin() As Char

            ''' <summary>
            ''' NeicAMax is at positions 611 to 615.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NeicAMax() As Char

            ''' <summary>
            ''' NeicAMaxAmt is at positions 616 to 619.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NeicAMaxAmt() As Char

            ''' <summary>
            ''' NeicAMinPct is at positions 620 to 623.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NeicAMinPct() As Char

            ''' <summary>
            ''' NeicAMaxPct is at positions 624 to 627.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NeicAMaxPct() As Char

            ''' <summary>
            ''' The NeicB group follows at positions 628 to 649. NeicBMin is at 628 to 632.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NeicBMin() As Char

            ''' <summary>
            ''' NeicBMax is at positions 633 to 637.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NeicBMax() As Char

            ''' <summary>
            ''' NeicBMaxAmt is at positions 638 to 641.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NeicBMaxAmt() As Char

            ''' <summary>
            ''' NeicBMinPct is at positions 642 to 645.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NeicBMinPct() As Char

            ''' <summary>
            ''' NeicBMaxPct is at positions 646 to 649.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NeicBMaxPct() As Char

            ''' <summary>
            ''' The NeicC group ends the Neic section at positions 650 to 671. NeicCMin is at 650 to
            ''' 654.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NeicCMin() As Char

            ''' <summary>
            ''' NeicCMax is at positions 655 to 659.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NeicCMax() As Char

            ''' <summary>
            ''' NeicCMaxAmt is at positions 660 to 663.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NeicCMaxAmt() As Char

            ''' <summary>
            ''' NeicCMinPct is at positions 664 to 667.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NeicCMinPct() As Char

            ''' <summary>
            ''' NeicCMaxPct is at positions 668 to 671. NraFlag follows at 672 and 673.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NeicCMaxPct() As Char

            '   Nra Section
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00NraFlag() As Char

            ''' <summary>
            ''' NraWageAdj is at positions 674 to 678.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraWageAdj() As Char

            ''' <summary>
            ''' NraSupRate is at positions 679 and 680.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00NraSupRate() As Char

            ''' <summary>
            ''' The nonresident runs hold 10 entries each, not 30. NraOver covers positions 681 to
            ''' 730, and NraOver_n starts at 681 + 5 × (n − 1), so NraOver_10 sits at 726 to 730.
            ''' Adding an eleventh entry means declaring a new field here, which pushes NraNotOver
            ''' and everything after it 5 characters further on.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraOver_1() As Char

            ''' <summary>
            ''' NraOver_2 is at 686 to 690. The four Nra runs share their own index, so NraOver_n
            ''' lines up with NraNotOver_n, NraTaxBase_n and NraTaxPct_n, and not with the 30-entry
            ''' Over run.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraOver_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraOver_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraOver_4() As Char

            ''' <summary>
            ''' NraOver_5 is at 701 to 705.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraOver_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraOver_6() As Char

            ''' <summary>
            ''' NraOver_7 is at 711 to 715. A position p from 681 to 730 lies in NraOver_((p − 681)
            ''' / 5 rounded down, plus 1). For example, 713 gives 32 / 5 = 6, plus 1, so NraOver_7.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraOver_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraOver_8() As Char

            ''' <summary>
            ''' NraOver_9 is at 721 to 725, the entry before NraOver_10 closes this run.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraOver_9() As Char

            ''' <summary>
            ''' NraOver_10 is at positions 726 to 730.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraOver_10() As Char

            ''' <summary>
            ''' NraNotOver covers positions 731 to 780. NraNotOver_n starts at 731 + 5 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraNotOver_1() As Char

            ''' <summary>
            ''' NraNotOver_2 is at 736 to 740. With ten 5-character entries per run, NraNotOver_n
            ''' starts exactly 50 positions after NraOver_n: 686 + 50 = 736.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraNotOver_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraNotOver_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraNotOver_4() As Char

            ''' <summary>
            ''' NraNotOver_5 is at 751 to 755. Its partners are NraOver_5 at 701 to 705,
            ''' NraTaxBase_5 at 801 to 805 and NraTaxPct_5 at 847 to 850.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraNotOver_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraNotOver_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraNotOver_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraNotOver_8() As Char

            ''' <summary>
            ''' NraNotOver_9 is at 771 to 775.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraNotOver_9() As Char

            ''' <summary>
            ''' NraNotOver_10 is at positions 776 to 780.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraNotOver_10() As Char

            ''' <summary>
            ''' NraTaxBase entries are 5 characters wide, while the 30-entry TaxBase run is 4 wide.
            ''' The 10 entries take positions 781 to 830, and NraTaxBase_n starts at 781 + 5 × (n −
            ''' 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraTaxBase_1() As Char

            ''' <summary>
            ''' NraTaxBase_2 is at 786 to 790. NraTaxBase keeps the 5-character width of NraNotOver,
            ''' so the 50-position step holds once more: NraNotOver_2 at 736 plus 50 is 786.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraTaxBase_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraTaxBase_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraTaxBase_4() As Char

            ''' <summary>
            ''' NraTaxBase_5 is at 801 to 805.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraTaxBase_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraTaxBase_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraTaxBase_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraTaxBase_8() As Char

            ''' <summary>
            ''' NraTaxBase_9 is at 821 to 825.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraTaxBase_9() As Char

            ''' <summary>
            ''' NraTaxBase_10 is at positions 826 to 830.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00NraTaxBase_10() As Char

            ''' <summary>
            ''' NraTaxPct entries are 4 characters wide, while the 30-entry TaxPct run is 2 wide.
            ''' The 10 entries take positions 831 to 870.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NraTaxPct_1() As Char

            ''' <summary>
            ''' NraTaxPct_2 is at 835 to 838. At 4 characters per entry this run breaks the
            ''' 50-position step, and NraTaxPct_n starts at 831 + 4 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NraTaxPct_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NraTaxPct_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NraTaxPct_4() As Char

            ''' <summary>
            ''' NraTaxPct_5 is at 847 to 850.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NraTaxPct_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NraTaxPct_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NraTaxPct_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NraTaxPct_8() As Char

            ''' <summary>
            ''' NraTaxPct_9 is at 863 to 866. The whole Nra block, from NraFlag through
            ''' NraTaxPct_10, is 2 + 5 + 2 + 50 + 50 + 50 + 40 = 199 characters, from 672 to 870.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NraTaxPct_9() As Char

            ''' <summary>
            ''' NraTaxPct_10 is at positions 867 to 870.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NraTaxPct_10() As Char

            ''' <summary>
            ''' Nra2020WageAdj is at positions 871 to 875. It is separate from NraWageAdj at 674,
            ''' with the nonresident runs between them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit00Nra2020WageAdj() As Char

            ''' <summary>
            ''' 20WHFlag is at positions 876 and 877.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit0020WHFlag() As Char

            ''' <summary>
            ''' The WS table starts here. WSMStat takes one character per entry at positions 878 to
            ''' 907, and WSMStat_n is at 877 + n.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_1() As Char

            ''' <summary>
            ''' WSMStat_2 is at 879. Like MStat, each WSMStat entry is one character, so a position
            ''' p from 878 to 907 is WSMStat_(p − 877).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_9() As Char

            ''' <summary>
            ''' WSMStat_10 is at 887, exactly 784 positions after MStat_10 at 103. The same 784
            ''' offset links each WSOver_n to Over_n.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_14() As Char

            ''' <summary>
            ''' WSMStat_15 is at 892.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_19() As Char

            ''' <summary>
            ''' WSMStat_20 is at 897. Its WS partners are WSOver_20 at 1003 to 1007, WSNotOver_20 at
            ''' 1153 to 1157, WSTaxBase_20 at 1303 to 1307, WSTaxPct_20 at 1434 to 1437 and
            ''' WSWageExcd_20 at 1573 to 1577.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_28() As Char

            ''' <summary>
            ''' WSMStat_29 is at 906.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_29() As Char

            ''' <summary>
            ''' WSMStat_30 is at position 907.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_30() As Char

            ''' <summary>
            ''' WSOver covers positions 908 to 1057. WSOver_n starts at 908 + 5 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_1() As Char

            ''' <summary>
            ''' WSOver_2 is at 913 to 917. WSOver has the same 5-character width as Over and sits
            ''' after the same run of single-character entries, so WSOver_n is always 784 positions
            ''' after Over_n: 129 + 784 = 913.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_9() As Char

            ''' <summary>
            ''' WSOver_10 is at 953 to 957.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_14() As Char

            ''' <summary>
            ''' WSOver_15 is at 978 to 982. Position 1000 lies in WSOver_19, because (1000 − 908) /
            ''' 5 rounded down is 18, plus 1 gives 19, and WSOver_19 spans 998 to 1002.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_19() As Char

            ''' <summary>
            ''' WSOver_20 is at 1003 to 1007.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_28() As Char

            ''' <summary>
            ''' WSOver_29 is at 1048 to 1052.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_29() As Char

            ''' <summary>
            ''' WSOver_30 is at positions 1053 to 1057.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSOver_30() As Char

            ''' <summary>
            ''' WSNotOver covers positions 1058 to 1207. WSNotOver_n starts at 1058 + 5 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_1() As Char

            ''' <summary>
            ''' WSNotOver_2 is at 1063 to 1067. It is 150 after WSOver_2, the same step as between
            ''' Over and NotOver, because both runs are thirty 5-character entries.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_9() As Char

            ''' <summary>
            ''' WSNotOver_10 is at 1103 to 1107.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_14() As Char

            ''' <summary>
            ''' WSNotOver_15 is at 1128 to 1132.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_19() As Char

            ''' <summary>
            ''' WSNotOver_20 is at 1153 to 1157. Widening WSNotOver alone from 5 to 6 characters
            ''' would add 30 characters, push WSTaxBase_1 from 1208 to 1238 and move the start of
            ''' the WC table from 1628 to 1658.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_28() As Char

            ''' <summary>
            ''' WSNotOver_29 is at 1198 to 1202.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_29() As Char

            ''' <summary>
            ''' WSNotOver_30 is at positions 1203 to 1207.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSNotOver_30() As Char

            ''' <summary>
            ''' WSTaxBase entries are 5 characters wide, unlike the 4-wide TaxBase run in the first
            ''' table. The 30 entries take positions 1208 to 1357, and WSTaxBase_n starts at 1208 +
            ''' 5 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_1() As Char

            ''' <summary>
            ''' WSTaxBase_2 is at 1213 to 1217. WSTaxBase is 5 wide, so the 150-position step
            ''' continues from WSNotOver_n to WSTaxBase_n: 1063 + 150 = 1213. The first table's
            ''' TaxBase, at 4 wide, does not follow this step.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_9() As Char

            ''' <summary>
            ''' WSTaxBase_10 is at 1253 to 1257.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_14() As Char

            ''' <summary>
            ''' WSTaxBase_15 is at 1278 to 1282. Narrowing this run to the 4 characters of TaxBase
            ''' would remove 30 characters and pull WSTaxPct_1 back from 1358 to 1328.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_19() As Char

            ''' <summary>
            ''' WSTaxBase_20 is at 1303 to 1307.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_28() As Char

            ''' <summary>
            ''' WSTaxBase_29 is at 1348 to 1352.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_29() As Char

            ''' <summary>
            ''' WSTaxBase_30 is at positions 1353 to 1357.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSTaxBase_30() As Char

            ''' <summary>
            ''' WSTaxPct entries are 4 characters wide, unlike the 2-wide TaxPct run. The 30 entries
            ''' take 120 characters, from 1358 to 1477, and WSTaxPct_n starts at 1358 + 4 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_1() As Char

            ''' <summary>
            ''' WSTaxPct_2 is at 1362 to 1365. At 4 characters this is the only run in the WS table
            ''' whose step is not 5 or 1, so the 150-position link used for the runs before it does
            ''' not hold here.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_9() As Char

            ''' <summary>
            ''' WSTaxPct_10 is at 1394 to 1397. Position 1400 maps to WSTaxPct_11, since (1400 −
            ''' 1358) / 4 rounded down is 10, plus 1 gives 11, and WSTaxPct_11 spans 1398 to 1401.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_14() As Char

            ''' <summary>
            ''' WSTaxPct_15 is at 1414 to 1417.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_19() As Char

            ''' <summary>
            ''' WSTaxPct_20 is at 1434 to 1437.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_28() As Char

            ''' <summary>
            ''' WSTaxPct_29 is at 1470 to 1473.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_29() As Char

            ''' <summary>
            ''' WSTaxPct_30 is at positions 1474 to 1477.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WSTaxPct_30() As Char

            ''' <summary>
            ''' WSWageExcd is a sixth 30-entry run with no counterpart in the first 30-entry table.
            ''' It holds 30 entries of 5 characters at positions 1478 to 1627, and WSWageExcd_n
            ''' starts at 1478 + 5 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_1() As Char

            ''' <summary>
            ''' WSWageExcd_2 is at 1483 to 1487. The run returns to 5-character entries, so
            ''' WSWageExcd_n starts 120 positions after WSTaxPct_1 plus 5 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_9() As Char

            ''' <summary>
            ''' WSWageExcd_10 is at 1523 to 1527.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_14() As Char

            ''' <summary>
            ''' WSWageExcd_15 is at 1548 to 1552.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_19() As Char

            ''' <summary>
            ''' WSWageExcd_20 is at 1573 to 1577.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_28() As Char

            ''' <summary>
            ''' WSWageExcd_29 is at 1618 to 1622. The WS table as a whole spans 30 + 150 + 150 + 150
            ''' + 120 + 150 = 750 characters, from 878 to 1627.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_29() As Char

            ''' <summary>
            ''' WSWageExcd_30 is at positions 1623 to 1627. The WC table starts at 1628.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WSWageExcd_30() As Char

            ''' <summary>
            ''' The WC table repeats the WS table's shape: MStat, Over, NotOver, TaxBase, TaxPct and
            ''' WageExcd, with 30 entries each. WCMStat takes one character per entry at positions
            ''' 1628 to 1657. WCMStat_n is at 1627 + n.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_1() As Char

            ''' <summary>
            ''' WCMStat_2 is at 1629. Each WC entry up to WCWageExcd_28 sits exactly 750 positions
            ''' after its WS counterpart, which is the width of the WS table. For example, WSMStat_2
            ''' at 879 plus 750 is 1629.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_9() As Char

            ''' <summary>
            ''' WCMStat_10 is at 1637, which is WSMStat_10 at 887 plus 750.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_14() As Char

            ''' <summary>
            ''' WCMStat_15 is at 1642.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_19() As Char

            ''' <summary>
            ''' WCMStat_20 is at 1647.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_28() As Char

            ''' <summary>
            ''' WCMStat_29 is at 1656. A position p from 1628 to 1657 is WCMStat_(p − 1627).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_29() As Char

            ''' <summary>
            ''' WCMStat_30 is at position 1657.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_30() As Char

            ''' <summary>
            ''' WCOver covers positions 1658 to 1807. WCOver_n starts at 1658 + 5 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_1() As Char

            ''' <summary>
            ''' WCOver_2 is at 1663 to 1667, which is WSOver_2 at 913 plus 750.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_9() As Char

            ''' <summary>
            ''' WCOver_10 is at 1703 to 1707.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_14() As Char

            ''' <summary>
            ''' WCOver_15 is at 1728 to 1732.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_19() As Char

            ''' <summary>
            ''' WCOver_20 is at 1753 to 1757. Its partners are WCMStat_20 at 1647, WCNotOver_20 at
            ''' 1903 to 1907, WCTaxBase_20 at 2053 to 2057, WCTaxPct_20 at 2184 to 2187 and
            ''' WCWageExcd_20 at 2323 to 2327.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_28() As Char

            ''' <summary>
            ''' WCOver_29 is at 1798 to 1802.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_29() As Char

            ''' <summary>
            ''' WCOver_30 is at positions 1803 to 1807.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCOver_30() As Char

            ''' <summary>
            ''' WCNotOver covers positions 1808 to 1957. WCNotOver_n starts at 1808 + 5 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_1() As Char

            ''' <summary>
            ''' WCNotOver_2 is at 1813 to 1817, which is 150 after WCOver_2, matching the step in
            ''' the WS table.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_9() As Char

            ''' <summary>
            ''' WCNotOver_10 is at 1853 to 1857.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_14() As Char

            ''' <summary>
            ''' WCNotOver_15 is at 1878 to 1882.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_19() As Char

            ''' <summary>
            ''' WCNotOver_20 is at 1903 to 1907.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_28() As Char

            ''' <summary>
            ''' WCNotOver_29 is at 1948 to 1952.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_29() As Char

            ''' <summary>
            ''' WCNotOver_30 is at positions 1953 to 1957.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCNotOver_30() As Char

            ''' <summary>
            ''' WCTaxBase entries are 5 characters wide, the same as WSTaxBase. They take positions
            ''' 1958 to 2107, and WCTaxBase_n starts at 1958 + 5 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_1() As Char

            ''' <summary>
            ''' WCTaxBase_2 is at 1963 to 1967, which is WSTaxBase_2 at 1213 plus 750.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_9() As Char

            ''' <summary>
            ''' WCTaxBase_10 is at 2003 to 2007. Position 2000 falls in WCTaxBase_9, since (2000 −
            ''' 1958) / 5 rounded down is 8, plus 1 gives 9, and WCTaxBase_9 spans 1998 to 2002.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_14() As Char

            ''' <summary>
            ''' WCTaxBase_15 is at 2028 to 2032.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_19() As Char

            ''' <summary>
            ''' WCTaxBase_20 is at 2053 to 2057.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_28() As Char

            ''' <summary>
            ''' WCTaxBase_29 is at 2098 to 2102.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_29() As Char

            ''' <summary>
            ''' WCTaxBase_30 is at positions 2103 to 2107.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCTaxBase_30() As Char

            ''' <summary>
            ''' WCTaxPct entries are 4 characters wide and take positions 2108 to 2227. WCTaxPct_n
            ''' starts at 2108 + 4 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_1() As Char

            ''' <summary>
            ''' WCTaxPct_2 is at 2112 to 2115, which is WSTaxPct_2 at 1362 plus 750. Like WSTaxPct,
            ''' this run steps by 4.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_9() As Char

            ''' <summary>
            ''' WCTaxPct_10 is at 2144 to 2147.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_14() As Char

            ''' <summary>
            ''' WCTaxPct_15 is at 2164 to 2167.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_19() As Char

            ''' <summary>
            ''' WCTaxPct_20 is at 2184 to 2187.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_26() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_27() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_28() As Char

            ''' <summary>
            ''' WCTaxPct_29 is at 2220 to 2223.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_29() As Char

            ''' <summary>
            ''' WCTaxPct_30 is at positions 2224 to 2227.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCTaxPct_30() As Char

            ''' <summary>
            ''' WCWageExcd_1 starts at position 2228. Entries _1 through _28 are 5 characters each
            ''' and end at 2367, so WCWageExcd_n for n up to 28 starts at 2228 + 5 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_1() As Char

            ''' <summary>
            ''' WCWageExcd_2 is at 2233 to 2237, which is WSWageExcd_2 at 1483 plus 750.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_9() As Char

            ''' <summary>
            ''' WCWageExcd_10 is at 2273 to 2277.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_14() As Char

            ''' <summary>
            ''' WCWageExcd_15 is at 2298 to 2302. Position 2300 maps here, since (2300 − 2228) / 5
            ''' rounded down is 14, plus 1 gives 15.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_19() As Char

            ''' <summary>
            ''' WCWageExcd_20 is at 2323 to 2327.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_25() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_26() As Char

            ''' <summary>
            ''' WCWageExcd_27 is at 2358 to 2362. The 750-position offset from WSWageExcd_n still
            ''' holds for this entry and for _28.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_27() As Char

            ''' <summary>
            ''' WCWageExcd_28 is at positions 2363 to 2367.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txfit0020WCWageExcd_28() As Char

            ''' <summary>
            ''' WCWageExcd_29 is declared 4 characters wide, not 5 like entries _1 through _28 and
            ''' like WSWageExcd_29. It therefore sits at 2368 to 2371, and the formula 2228 + 5 × (n
            ''' − 1) stops applying from this entry on. Any code that slices this field by offset
            ''' must use width 4.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCWageExcd_29() As Char

            ''' <summary>
            ''' WCWageExcd_30 is also 4 wide, at 2372 to 2375, the last four characters of the
            ''' 2376-character record. Because the WC table ends with these two narrower entries, it
            ''' spans 748 characters, two fewer than the WS table. Appending a field after this one
            ''' adds to the total but moves no existing position, while inserting one anywhere
            ''' earlier shifts this field too.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit0020WCWageExcd_30() As Char

        End Structure

    End Structure
End Class
