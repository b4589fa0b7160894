Imports TELTANOR.CommonUtilities
Imports TELTANOR.CommonUtilities.TELTANORConvert
Imports System.Runtime.InteropServices
Imports TELTANOR.Processing.BaseClasses
Imports qs = TELTANORAppSession.TELTANORAppSessionClass

Partial Public Class PERPAY
   Partial Structure TXSIT45
      Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

      ''' <summary>
      ''' The field order is the record layout. No offsets are given, so each field starts where the
      ''' one before it ends, and adding, removing, reordering or resizing any field moves every
      ''' field after it. The widths add up to 1128 character positions.
      ''' </summary>
      Private Structure QDBIStruct
         ''' <summary>
         ''' SizeConst fixes only the width each array takes in the marshaled record. Nothing in
         ''' this declaration allocates or length-checks the managed arrays. EffDate takes positions
         ''' 0 to 7, AuditDate 8 to 15 and AuditId 16 to 23.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45EffDate() As Char
         ''' <summary>
         ''' AuditDate fixes where AuditId starts. Widening it from 8 to 10 positions would move
         ''' AuditId from 16 to 18, push every later field two positions right, and grow the record
         ''' from 1128 to 1130.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45AuditDate() As Char
         ''' <summary>
         ''' No CharSet is declared, so marshaling uses the Ansi default. Under that default each
         ''' Char here becomes one byte, so the 1128 character positions are also 1128 bytes of
         ''' marshaled record.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45AuditId() As Char
         ''' <summary>
         ''' Positions 24 to 53. The four-position rate that follows starts at 54.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
         Friend Txsit45Comment() As Char
         ''' <summary>
         ''' Every field, amounts and percentages included, is a character array, so values keep
         ''' their text form. This layout declares no sign, scale or numeric type for them.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45SupRate() As Char
         ''' <summary>
         ''' The single and married withholding fields take eight positions each, at 58 and 66, so
         ''' the leading fields end at 74.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45WhSingle() As Char
         ''' <summary>
         ''' WhMarried covers 66 to 73. The leading block adds up as 8 + 8 + 8 + 30 + 4 + 8 + 8 =
         ''' 74, which is exactly where MStat_1 begins.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45WhMarried() As Char
         ''' <summary>
         ''' Thirty one-position fields, numbered 1 to 30, run from 74 to 103. The Over, NotOver,
         ''' TaxBase and TaxPct groups use the same suffixes. Each group must keep exactly 30
         ''' entries in ascending suffix order, or the offsets below no longer hold.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_1() As Char
         ''' <summary>
         ''' MStat_2 is at position 75. Suffix n in this group sits at 74 + (n − 1), and each of
         ''' these one-position fields holds exactly one character.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_5() As Char
         ''' <summary>
         ''' MStat_6 is at 74 + 5 = 79.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_6() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_7() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_8() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_9() As Char
         ''' <summary>
         ''' MStat_10 is at 83, so the first ten entries fill positions 74 to 83.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_10() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_11() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_12() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_13() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_14() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_15() As Char
         ''' <summary>
         ''' MStat_16 is at 89. This splits the group into 74 to 88 for the first fifteen entries
         ''' and 89 to 103 for the last fifteen.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_16() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_17() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_18() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_19() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_20() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_21() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_22() As Char
         ''' <summary>
         ''' MStat_23 is at 74 + 22 = 96.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_23() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_24() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_25() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_26() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_27() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_28() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_29() As Char
         ''' <summary>
         ''' MStat_30 sits at 103 = 74 + 29. Adding a thirty-first entry after it would move Over_1
         ''' from 104 to 105 and shift everything after it by one position, including the record
         ''' end.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend Txsit45MStat_30() As Char
         ''' <summary>
         ''' Thirty nine-position fields run from 104 to 373. Suffix n starts at 104 + 9 × (n − 1),
         ''' so Over_30 starts at 365 and ends at 373.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_1() As Char
         ''' <summary>
         ''' Over_2 covers 113 to 121. Over and NotOver both hold thirty nine-position fields, so
         ''' suffix n in NotOver is always exactly 270 positions after the same suffix in Over.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_6() As Char
         ''' <summary>
         ''' Over_7 starts at 104 + 9 × 6 = 158 and ends at 166.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_7() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_8() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_9() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_10() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_11() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_12() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_13() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_14() As Char
         ''' <summary>
         ''' Over_15 starts at 104 + 9 × 14 = 230 and ends at 238, just before the second half of
         ''' the group begins at 239.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_15() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_16() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_17() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_18() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_19() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_20() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_21() As Char
         ''' <summary>
         ''' Over_22 starts at 104 + 9 × 21 = 293 and ends at 301.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_22() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_23() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_24() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_25() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_26() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_27() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_28() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_29() As Char
         ''' <summary>
         ''' No separator position stands between Over_30 and NotOver_1 at 374. Only the declared
         ''' widths tell where one nine-position value ends and the next begins, so a width mistake
         ''' in either group misreads both.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45Over_30() As Char
         ''' <summary>
         ''' Thirty more nine-position fields run from 374 to 643. Suffix n starts at 374 + 9 × (n −
         ''' 1), so NotOver_1 starts at 374 and NotOver_30 at 635.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_1() As Char
         ''' <summary>
         ''' NotOver_2 starts at 383, which is Over_2's start of 113 plus 270, and ends at 391.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_6() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_7() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_8() As Char
         ''' <summary>
         ''' NotOver_9 starts at 374 + 9 × 8 = 446 and ends at 454.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_9() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_10() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_11() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_12() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_13() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_14() As Char
         ''' <summary>
         ''' NotOver_15 starts at 374 + 126 = 500, which is 270 after Over_15 at 230, and ends at
         ''' 508.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_15() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_16() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_17() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_18() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_19() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_20() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_21() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_22() As Char
         ''' <summary>
         ''' NotOver_23 starts at 374 + 9 × 22 = 572 and ends at 580.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_23() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_24() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_25() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_26() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_27() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_28() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_29() As Char
         ''' <summary>
         ''' NotOver_30 covers 635 to 643. Together the two nine-position groups take 540 positions,
         ''' 104 through 643, and TaxBase_1 follows at 644.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend Txsit45NotOver_30() As Char
         ''' <summary>
         ''' Thirty eight-position fields run from 644 to 883. Suffix n starts at 644 + 8 × (n − 1),
         ''' so TaxBase_30 starts at 876.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_1() As Char
         ''' <summary>
         ''' TaxBase_2 starts at 644 + 8 = 652. This group steps by 8 instead of 9, so its distance
         ''' from the matching Over entry is not fixed. Suffix 1 is 540 after Over_1, while suffix
         ''' 30 is only 511 after Over_30.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_6() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_7() As Char
         ''' <summary>
         ''' TaxBase_8 starts at 644 + 8 × 7 = 700 and ends at 707.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_8() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_9() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_10() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_11() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_12() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_13() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_14() As Char
         ''' <summary>
         ''' TaxBase_15 starts at 644 + 8 × 14 = 756 and ends at 763.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_15() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_16() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_17() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_18() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_19() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_20() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_21() As Char
         ''' <summary>
         ''' TaxBase_22 starts at 644 + 8 × 21 = 812 and ends at 819.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_22() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_23() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_24() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_25() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_26() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_27() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_28() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_29() As Char
         ''' <summary>
         ''' TaxBase_30 occupies 876 to 883, so the thirty eight-position fields total 240
         ''' positions. TaxPct_1 therefore begins at 884.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit45TaxBase_30() As Char
         ''' <summary>
         ''' Thirty four-position fields run from 884 to 1003, the same width as SupRate. Suffix n
         ''' starts at 884 + 4 × (n − 1).
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_1() As Char
         ''' <summary>
         ''' TaxPct_2 covers 888 to 891. For suffix n, TaxPct starts 240 − 4 × (n − 1) positions
         ''' after TaxBase. For example, suffix 2 gives 888 − 652 = 236.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_6() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_7() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_8() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_9() As Char
         ''' <summary>
         ''' TaxPct_10 starts at 884 + 4 × 9 = 920 and ends at 923.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_10() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_11() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_12() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_13() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_14() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_15() As Char
         ''' <summary>
         ''' TaxPct_16 starts at 884 + 4 × 15 = 944 and ends at 947.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_16() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_17() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_18() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_19() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_20() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_21() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_22() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_23() As Char
         ''' <summary>
         ''' TaxPct_24 starts at 884 + 4 × 23 = 976 and ends at 979.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_24() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_25() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_26() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_27() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_28() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_29() As Char
         ''' <summary>
         ''' TaxPct_30 covers 1000 to 1003. The five thirty-entry groups take 30 + 270 + 270 + 240 +
         ''' 120 = 930 positions, from 74 through 1003.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend Txsit45TaxPct_30() As Char
         ''' <summary>
         ''' This field starts at 1004, right after the last numbered field. All fields from here to
         ''' the end follow the 30-entry groups, so changing the count or width of any numbered
         ''' group moves them too.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend Txsit4505SegValid() As Char
         ''' <summary>
         ''' These eight-position fields come in single and married pairs: SWh at 1006, MWh at 1014,
         ''' SWhBase at 1022, MWhBase at 1030, SCrWageBase at 1038 and MCrWageBase at 1046.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit4505SWh() As Char
         ''' <summary>
         ''' MWh spans 1014 to 1021, directly after SWh at 1006 to 1013. In each of these three
         ''' pairs the S field comes first, so the matching M field starts eight positions after it.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit4505MWh() As Char
         ''' <summary>
         ''' SWhBase at 1022 starts the second pair. The three eight-position pairs together take 48
         ''' positions, 1006 through 1053.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit4505SWhBase() As Char
         ''' <summary>
         ''' MWhBase spans 1030 to 1037, eight positions after SWhBase.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit4505MWhBase() As Char
         ''' <summary>
         ''' SCrWageBase spans 1038 to 1045 and opens the third pair.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit4505SCrWageBase() As Char
         ''' <summary>
         ''' MCrWageBase ends at 1053 and is the last eight-position field. The six-position fields
         ''' begin right after it at 1054.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend Txsit4505MCrWageBase() As Char
         ''' <summary>
         ''' These six-position fields also come in single and married pairs: SBaseTax at 1054,
         ''' MBaseTax at 1060, SCrFactor at 1066 and MCrFactor at 1072.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
         Friend Txsit4505SBaseTax() As Char
         ''' <summary>
         ''' MBaseTax spans 1060 to 1065. These fields are two positions narrower than the
         ''' eight-position pairs above, so moving a field from one block to the other without
         ''' changing its width shifts every later offset.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
         Friend Txsit4505MBaseTax() As Char
         ''' <summary>
         ''' SCrFactor spans 1066 to 1071, six positions after MBaseTax.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
         Friend Txsit4505SCrFactor() As Char
         ''' <summary>
         ''' MCrFactor spans 1072 to 1077. That closes a 24-position block that began at 1054, and
         ''' it ends right before the 50-position field at 1078.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
         Friend Txsit4505MCrFactor() As Char
         ''' <summary>
         ''' This field covers the last 50 positions, 1078 to 1127. Shrinking or removing it changes
         ''' the total record length of 1128.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
         Friend Txsit4505Rfu() As Char
      End Structure 'QDBIStruct


   End Structure 'TXSIT45 (in partial class PERPAY)

End Class 'PERPAY (in namespace LorroZo.Databases)
