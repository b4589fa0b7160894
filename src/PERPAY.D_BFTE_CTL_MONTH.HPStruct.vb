Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.QSSNETBase

Partial Public Class PERPAY

    Partial Public Structure D_BFTE_CTL_MONTH
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Fields are laid out one after another in declaration order, and each SizeConst is
            ''' the width of that field in characters. The whole record is 772 characters: 16 for
            ''' the leading district, year, id, month and days fields, then six day blocks of 31 × 4
            ''' = 124 characters each, then 12 for the three audit fields. Changing a width, adding
            ''' a field or reordering one shifts the offset of every later field, so this layout
            ''' must match the stored record exactly. BfcmDiNo sits at offset 0–1.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BfcmDiNo() As Char
            ''' <summary>
            ''' BfcmYrNo occupies offsets 2–3.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BfcmYrNo() As Char
            ''' <summary>
            ''' BfcmIdNo is the widest of the leading fields and spans offsets 4–11. With the
            ''' district and year fields before it, the first 12 characters hold the district, year
            ''' and id the record belongs to.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BfcmIdNo() As Char
            ''' <summary>
            ''' BfcmMonth occupies offsets 12–13.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BfcmMonth() As Char
            ''' <summary>
            ''' BfcmDays occupies offsets 14–15. The day blocks below always reserve 31 slots
            ''' whatever this field holds, so the record width stays the same for every month. Slots
            ''' past the end of a shorter month still take up space in the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BfcmDays() As Char
            ''' <summary>
            ''' The budget block starts at offset 16. Day n of this block is at 16 + 4 × (n − 1);
            ''' for example, day 10 is at 52 and day 31 is at 136, so the block ends at 139. Every
            ''' day value in every block is kept as four characters rather than as a number, so any
            ''' numeric meaning has to be applied when the characters are read. The day suffixes
            ''' must stay contiguous from 1 to 31: a gap or a duplicate would change the block size
            ''' and move every block after it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_1() As Char
            ''' <summary>
            ''' BfcmBfteBudget_2 spans offsets 20–23, directly after day 1 at 16–19. Within this
            ''' block, day n starts at 12 + 4 × n, which is the general formula with k = 0
            ''' simplified. For day 2 that gives 12 + 8 = 20. Every later budget day follows the
            ''' same step of four.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_3() As Char
            ''' <summary>
            ''' Day 4 of the budget block spans 28–31. Every day slot has a fixed width, so a value
            ''' written here must fill exactly four positions. A shorter value still takes all four.
            ''' A longer one cannot be stored without moving every field after it and breaking the
            ''' offsets of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_7() As Char
            ''' <summary>
            ''' SizeConst sets the width only in the marshaled record. The managed Char array is a
            ''' separate object whose length is set by whatever code assigns it. Any code that fills
            ''' BfcmBfteBudget_8, or any other slot, must supply an array whose length matches the
            ''' declared four so that it lines up with offsets 40–43.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_15() As Char
            ''' <summary>
            ''' Day 16 of the budget block, the middle of the month, starts at 12 + 4 × 16 = 76 and
            ''' ends at 79. Half the block, 16 of 31 slots or 64 characters, lies at or before this
            ''' point.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_22() As Char
            ''' <summary>
            ''' Day 23 of the budget block spans 104–107. Each day is a separate field rather than
            ''' an element of one array. Code that walks days 1 to 31 must therefore name each
            ''' field, for example BfcmBfteBudget_23, or build the name from the day number. It
            ''' cannot index into a single collection.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_28() As Char
            ''' <summary>
            ''' Day 29 starts at 128. For a 28-day month, slots 29–31 of this block sit unused at
            ''' 128–139. That is 12 characters per block, or 72 characters across all six day
            ''' blocks, still present in every such record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_30() As Char
            ''' <summary>
            ''' BfcmBfteBudget_31 is the only budget slot that a 30-day month leaves unused. Its end
            ''' at offset 139 closes the budget block, and the next field begins at 140.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteBudget_31() As Char
            ''' <summary>
            ''' The positioned block starts at offset 140, which is 16 + 124. In general, day n of
            ''' block k (counting the budget block as k = 0) is at 16 + 124 × k + 4 × (n − 1). Here,
            ''' day 31 is at 260 and the block ends at 263.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_1() As Char
            ''' <summary>
            ''' BfcmBftePos_2 spans 144–147. For this block, day n starts at 136 + 4 × n. The same
            ''' day in consecutive blocks always lies 124 characters apart. Budget day 2 at 20 plus
            ''' 124 gives this slot at 144.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_8() As Char
            ''' <summary>
            ''' Day 9 of the positioned block starts at 136 + 36 = 172 and ends at 175.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_14() As Char
            ''' <summary>
            ''' Day 15 of the positioned block starts at 136 + 60 = 196. It is exactly 124
            ''' characters after budget day 15 at 72, so a reader that compares the two figures for
            ''' one day can step by one block width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_21() As Char
            ''' <summary>
            ''' Day 22 of the positioned block spans 224–227.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_28() As Char
            ''' <summary>
            ''' Day 29 of the positioned block starts at 252. Together with day 30 at 256 and day 31
            ''' at 260, these are the slots of this block that shorter months leave unused.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_30() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePos_31() As Char
            ''' <summary>
            ''' The positioned-adjustment block is block k = 2, starting at offset 264 and ending at
            ''' 387. Day 5 of this block, for example, is at 264 + 16 = 280.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_1() As Char
            ''' <summary>
            ''' BfcmBftePosAdj_2 spans 268–271. For this block, day n starts at 260 + 4 × n. Day 1
            ''' of each block in turn sits at 16, 140, 264, 388, 512 and 636.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_10() As Char
            ''' <summary>
            ''' An offset can be mapped back to its field. The block is k = (offset − 16) \ 124 and
            ''' the day is ((offset − 16) Mod 124) \ 4 + 1. For offset 300, 284 \ 124 = 2 with
            ''' remainder 36, and 36 \ 4 = 9. That gives day 10 of block 2, which is this field,
            ''' BfcmBftePosAdj_10, at 300–303.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_19() As Char
            ''' <summary>
            ''' Day 19 of the positioned-adjustment block starts at 260 + 76 = 336 and ends at 339.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_30() As Char
            ''' <summary>
            ''' BfcmBftePosAdj_31 spans 384–387, the last four characters of this block.
            ''' BfcmBftePosRel_1 follows immediately at 388, with no padding between blocks.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosAdj_31() As Char
            ''' <summary>
            ''' The positioned-release block is block k = 3, starting at offset 388 and ending at
            ''' 511.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_1() As Char
            ''' <summary>
            ''' BfcmBftePosRel_2 spans 392–395. For this block, day n starts at 384 + 4 × n.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_8() As Char
            ''' <summary>
            ''' Day 8 of the positioned-release block starts at 384 + 32 = 416. HPStruct is Private
            ''' inside D_BFTE_CTL_MONTH. So, despite the Friend modifier, only code of
            ''' D_BFTE_CTL_MONTH can reach this or any other field of the layout directly.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_16() As Char
            ''' <summary>
            ''' Day 16 of the positioned-release block spans 448–451. This is 3 × 124 = 372
            ''' characters after budget day 16 at 76.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_30() As Char
            ''' <summary>
            ''' BfcmBftePosRel_31 spans 508–511 and ends this block. BfcmBfteAssign_1 begins at 512,
            ''' which is 16 + 124 × 4. Because block boundaries meet exactly, resizing any slot in
            ''' an earlier block would push this boundary and every later one.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBftePosRel_31() As Char
            ''' <summary>
            ''' The assigned block is block k = 4, starting at offset 512. Day 15 of this block is
            ''' at 16 + 124 × 4 + 4 × 14 = 568.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_1() As Char
            ''' <summary>
            ''' BfcmBfteAssign_2 spans 516–519. For the assigned block, day n starts at 508 + 4 × n.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_8() As Char
            ''' <summary>
            ''' Day 9 of the assigned block starts at 508 + 36 = 544 and ends at 547.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_19() As Char
            ''' <summary>
            ''' Day 20 of the assigned block spans 588–591. Taken through the general formula, 16 +
            ''' 124 × 4 + 4 × 19 = 16 + 496 + 76 = 588, which matches.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_30() As Char
            ''' <summary>
            ''' BfcmBfteAssign_31 spans 632–635, the last slot of the assigned block. The
            ''' assigned-adjustment block starts right after it at 636.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssign_31() As Char
            ''' <summary>
            ''' The assigned-adjustment block is block k = 5, the last of six day blocks, running
            ''' from offset 636 to 759. Because of this sixth block, the audit fields start at 760
            ''' rather than at the 636 that five blocks would give.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_1() As Char
            ''' <summary>
            ''' BfcmBfteAssignAdj_2 spans 640–643. For this final block, day n starts at 632 + 4 ×
            ''' n.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_9() As Char
            ''' <summary>
            ''' Day 10 of the assigned-adjustment block starts at 632 + 40 = 672. It is five block
            ''' widths, 620 characters, after budget day 10.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_16() As Char
            ''' <summary>
            ''' Day 17 of the assigned-adjustment block spans 700–703. The reverse mapping confirms
            ''' it. For offset 701, (701 − 16) \ 124 = 5 with remainder 65, and 65 \ 4 = 16, giving
            ''' day 17. The value 65 Mod 4 = 1 says 701 is the second character of the slot.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_24() As Char
            ''' <summary>
            ''' Day 25 of the assigned-adjustment block starts at 632 + 100 = 732 and ends at 735.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_30() As Char
            ''' <summary>
            ''' BfcmBfteAssignAdj_31 spans 756–759, the final day slot in the record. Six blocks of
            ''' 124 give 744 characters of day data, from offset 16 through 759. Because HPStruct is
            ''' Partial, a field declared in another part of it would also belong to this structure
            ''' and change the marshaled size of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmBfteAssignAdj_31() As Char
            ''' <summary>
            ''' The three audit fields follow the last day block directly. BfcmAuditId occupies
            ''' offsets 760–763.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmAuditId() As Char
            ''' <summary>
            ''' BfcmAuditDate occupies offsets 764–767. At four characters, it has the same width as
            ''' a single day value.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmAuditDate() As Char
            ''' <summary>
            ''' BfcmAuditTime occupies offsets 768–771 and is the last field, which brings the
            ''' record to 772 characters. Any field appended after it would lengthen every record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BfcmAuditTime() As Char
        End Structure

    End Structure

End Class
