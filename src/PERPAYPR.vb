' Describes a fixed-width character record that TXSIT05 lays over unmanaged memory through interop
' marshaling. The private QDBIStruct nested in TXSIT05 declares every field as a Char array
' marshaled by value with a fixed SizeConst. Sequential layout places the fields back to back in
' declaration order, so each field's position is the sum of the widths declared before it. The
' record opens with fifteen single fields, then five groups that each repeat with suffixes 1
' through 30, for 1,068 characters in all. The Imports supplies StructLayout, LayoutKind,
' MarshalAs and UnmanagedType.
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure TXSIT05
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "DBI structure"
        ' NOTE: this is a non-public nested structure used only within this TXSIT05 Partial structure

        <StructLayout(LayoutKind.Sequential)> _
        Private Structure QDBIStruct
            ''' <summary>
            ''' Offsets in these comments are counted in characters from the start of the record,
            ''' and Txsit05EffDate fills positions 0 to 7. Because the layout is sequential, moving,
            ''' removing or resizing any field shifts every field after it, and the record no longer
            ''' lines up with memory arranged in this order. As array fields of a structure, each
            ''' one is Nothing until code assigns it an array.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05EffDate() As Char
            ''' <summary>
            ''' Txsit05AuditDate takes positions 8 to 15, directly after the effective date. No gap
            ''' separates them, since every field in the record is made only of characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05AuditDate() As Char
            ''' <summary>
            ''' Txsit05AuditId takes positions 16 to 23 and is eight characters like the two dates
            ''' before it, so the first three fields together span 24 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05AuditId() As Char
            ''' <summary>
            ''' Txsit05Comment is the widest single field, 30 characters at positions 24 to 53. Its
            ''' marshaled form always spans exactly SizeConst characters, whatever length the
            ''' managed array has.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Txsit05Comment() As Char
            ''' <summary>
            ''' Txsit05SupRate is four characters at 54 to 57, the same width as each Txsit05TaxPct
            ''' entry at the end of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05SupRate() As Char
            ''' <summary>
            ''' Txsit05LowIncS begins a run of four eight-character fields with suffixes S, M1, M2
            ''' and H, filling 58 to 89. Txsit05LowIncM1 starts at 66, Txsit05LowIncM2 at 74 and
            ''' Txsit05LowIncH at 82.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05LowIncS() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05LowIncM1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05LowIncM2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05LowIncH() As Char
            ''' <summary>
            ''' Txsit05EstDed occupies 90 to 97, between the Txsit05LowInc run and the Txsit05StdDed
            ''' run.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05EstDed() As Char
            ''' <summary>
            ''' Txsit05StdDedS repeats the S, M1, M2, H suffix pattern of the Txsit05LowInc fields
            ''' at eight characters each. The four fields start at 98, 106, 114 and 122, and the run
            ''' ends at 129.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05StdDedS() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05StdDedM1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05StdDedM2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05StdDedH() As Char
            ''' <summary>
            ''' Txsit05TaxCredit fills 130 to 137 and is the last single field; every position from
            ''' 138 on belongs to the five thirty-entry groups. The widths so far add up as 3 × 8 +
            ''' 30 + 4 + 10 × 8 = 138.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxCredit() As Char
            ''' <summary>
            ''' Txsit05MStat_1 opens thirty one-character fields at positions 138 to 167, with entry
            ''' n at 137 + n, so Txsit05MStat_10 is at 147. These are separate fields rather than
            ''' one array, so code reaching entry n has to name that field directly.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_1() As Char
            ''' <summary>
            ''' A width-one array still holds its character at index zero, so Txsit05MStat_2(0)
            ''' reads the single character at position 139.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_29() As Char
            ''' <summary>
            ''' Txsit05MStat_30 at position 167 is the last one-character field, and the next group
            ''' begins at 168.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit05MStat_30() As Char
            ''' <summary>
            ''' Txsit05Over_1 begins thirty nine-character fields covering 168 to 437. Entry n
            ''' starts at 168 + 9 × (n − 1), so Txsit05Over_2 starts at 177 and Txsit05Over_11 at
            ''' 258.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_29() As Char
            ''' <summary>
            ''' Txsit05Over_30 starts at 168 + 9 × 29 = 429 and ends at 437, which closes the group
            ''' at 270 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05Over_30() As Char
            ''' <summary>
            ''' Txsit05NotOver_1 starts a second group with the same width and count as Txsit05Over,
            ''' at 438 to 707. Entry n starts at 438 + 9 × (n − 1), so Txsit05NotOver_5 starts at
            ''' 474.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_29() As Char
            ''' <summary>
            ''' Txsit05NotOver_30 runs from 699 to 707, so the two nine-character groups together
            ''' take 540 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Txsit05NotOver_30() As Char
            ''' <summary>
            ''' Txsit05TaxBase_1 opens thirty eight-character fields at 708 to 947. Entry n starts
            ''' at 708 + 8 × (n − 1), so Txsit05TaxBase_3 starts at 724.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_29() As Char
            ''' <summary>
            ''' Txsit05TaxBase_30 starts at 940 and ends at 947, for 240 characters in this group.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsit05TaxBase_30() As Char
            ''' <summary>
            ''' Txsit05TaxPct_1 opens the last group, thirty four-character fields at 948 to 1,067.
            ''' Entry n starts at 948 + 4 × (n − 1), so Txsit05TaxPct_7 starts at 972.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_29() As Char
            ''' <summary>
            ''' Txsit05TaxPct_30 takes 1,064 to 1,067 and ends the record at 1,068 characters. A
            ''' field appended after it would lengthen the record without moving any earlier offset,
            ''' unlike an insertion anywhere above.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit05TaxPct_30() As Char
        End Structure
#End Region 'DBI structure
    End Structure

End Class
