' Defines the fixed-width record image kept inside TXSIT45: a structure made only of Char arrays,
' where each MarshalAs SizeConst sets how many characters a field takes when the structure is
' marshaled as one flat block. Fields are laid out one after another in declaration order, so each
' offset is the running sum of the widths before it. Adding, removing or reordering a field
' therefore shifts every later field. The record is a seven-field header, five groups of thirty
' numbered slots, ten fields prefixed Txsit4505 and a 50-character tail, 654 characters in all.
' Being Private and nested, HPStruct is reachable only from code within TXSIT45.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

#Region "Txsit"

    Partial Public Structure TXSIT45
        Implements IMasterfileRetriever

#Region "HP3000 Structure"

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Each field is a managed Char array that marshaling copies inline as exactly
            ''' SizeConst elements. Unless another part of this partial structure sets a different
            ''' character set, the default ANSI setting turns each Char into one byte, so the widths
            ''' below double as byte counts. A new HPStruct starts with every array set to Nothing,
            ''' so indexing one before it is assigned throws NullReferenceException. Offsets here
            ''' count from zero, and this field covers positions 0 to 3.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45EffDate() As Char
            ''' <summary>
            ''' Positions 4 to 7. It has the same width as the field above, so swapping the two
            ''' lines would exchange their contents without any size change to reveal it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45AuditDate() As Char
            ''' <summary>
            ''' Positions 8 to 11.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45AuditId() As Char
            ''' <summary>
            ''' At 30 characters this is the widest header field, covering positions 12 to 41, so
            ''' text longer than 30 characters has no room in the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Txsit45Comment() As Char
            ''' <summary>
            ''' Positions 42 and 43. Every field is character data with one-byte alignment, so no
            ''' padding is inserted and the next field starts directly at 44.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45SupRate() As Char
            ''' <summary>
            ''' Positions 44 to 47.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45WhSingle() As Char
            ''' <summary>
            ''' Positions 48 to 51, which closes the 52-character header.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45WhMarried() As Char
            ''' <summary>
            ''' First of thirty one-character slots numbered 1 to 30. Slot k sits at 51 + k, so slot
            ''' 1 is at 52 and slot 30 is at 81. The same numeric suffixes recur in the four groups
            ''' that follow.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_9() As Char
            ''' <summary>
            ''' Slot 10 sits at 51 + 10 = 61.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_19() As Char
            ''' <summary>
            ''' Slot 20 sits at 51 + 20 = 71.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_29() As Char
            ''' <summary>
            ''' Last one-character slot, at position 81. The group spans 30 characters in total.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit45MStat_30() As Char
            ''' <summary>
            ''' First of thirty five-character slots. Slot k starts at 82 + 5 × (k − 1), so slot 1
            ''' covers 82 to 86 and slot 2 starts at 87.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_14() As Char
            ''' <summary>
            ''' Slot 15 starts at 82 + 5 × 14 = 152 and ends at 156.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_29() As Char
            ''' <summary>
            ''' Slot 30 starts at 82 + 5 × 29 = 227 and ends at 231, finishing a 150-character
            ''' group.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45Over_30() As Char
            ''' <summary>
            ''' Second group of thirty five-character slots, placed directly after the first. Slot k
            ''' starts at 232 + 5 × (k − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_14() As Char
            ''' <summary>
            ''' Slot 15 here starts at 232 + 5 × 14 = 302.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_29() As Char
            ''' <summary>
            ''' Ends at position 381, after 30 × 5 = 150 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit45NotOver_30() As Char
            ''' <summary>
            ''' Thirty four-character slots starting at 382. Slot k starts at 382 + 4 × (k − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_14() As Char
            ''' <summary>
            ''' Slot 15 begins at 382 + 4 × 14 = 438.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_29() As Char
            ''' <summary>
            ''' Slot 30 covers 498 to 501, ending the 120-character group.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit45TaxBase_30() As Char
            ''' <summary>
            ''' Thirty two-character slots starting at 502. Slot k starts at 502 + 2 × (k − 1), so
            ''' slot 30 covers 560 and 561.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_14() As Char
            ''' <summary>
            ''' Slot 15 covers 530 and 531.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_29() As Char
            ''' <summary>
            ''' Last numbered slot. Every field after it sits at a fixed offset from 562 onward, so
            ''' a change in any group's count or width above moves all of them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit45TaxPct_30() As Char
            ''' <summary>
            ''' Positions 562 and 563, the first of the fields prefixed Txsit4505.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit4505SegValid() As Char
            ''' <summary>
            ''' Starts at 564. This field and the nine four-character fields after it form a
            ''' 40-character run from 564 to 603, with the S and M forms of each name paired in
            ''' order.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit4505SWh() As Char
            ''' <summary>
            ''' Positions 568 to 571.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit4505MWh() As Char
            ''' <summary>
            ''' Positions 572 to 575.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit4505SWhBase() As Char
            ''' <summary>
            ''' Positions 576 to 579.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit4505MWhBase() As Char
            ''' <summary>
            ''' Positions 580 to 583.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit4505SCrWageBase() As Char
            ''' <summary>
            ''' Positions 584 to 587.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit4505MCrWageBase() As Char
            ''' <summary>
            ''' Positions 588 to 591.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit4505SBaseTax() As Char
            ''' <summary>
            ''' Positions 592 to 595.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit4505MBaseTax() As Char
            ''' <summary>
            ''' Positions 596 to 599.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit4505SCrFactor() As Char
            ''' <summary>
            ''' Positions 600 to 603, the last four-character field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit4505MCrFactor() As Char
            ''' <summary>
            ''' The final 50 characters, positions 604 to 653, bring the record to 654. Shortening
            ''' or lengthening this tail changes the total size of the structure and where any field
            ''' added after it would begin.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Txsit4505Rfu() As Char
        End Structure

#End Region

    End Structure

#End Region

End Class
