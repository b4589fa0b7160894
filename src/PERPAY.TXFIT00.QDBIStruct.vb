Imports LorroZo.DBNETBase
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Partial Public Class PERPAY

#Region " Data Structure Definitions "

#Region " TXFIT00 Definitions @502"

    Partial Public Structure TXFIT00
        Implements TELTANORNetBase.IMasterfileRetriever

#Region " DBI Definitions "
        <StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)>
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' This layout is the record image itself. With Sequential layout the marshaller places
            ''' fields in declaration order, and with CharSet.Ansi each Char becomes one byte, so
            ''' every SizeConst below is a width in bytes. Every field is a byte array with an
            ''' alignment of one, so no padding is inserted. The record is exactly the sum of the
            ''' widths, 4560 bytes, and Marshal.SizeOf on this type should report that figure.
            ''' Inserting, removing, reordering or resizing any field moves every later offset and
            ''' no longer matches records written with the old layout. Keep every field in this one
            ''' declaration so that declaration order alone fixes the offsets. All offsets quoted in
            ''' these comments are zero-based. Each array must be allocated with its full SizeConst
            ''' length before the structure is marshalled, because a shorter embedded array fails
            ''' when the layout is copied out.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Txfit00EffDate() As Char '/ Txfit00EffDate 
            ''' <summary>
            ''' AuditDate is 8 bytes at offset 8, directly after EffDate at 0.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Txfit00AuditDate() As Char '/ Txfit00AuditDate 
            ''' <summary>
            ''' AuditId is 8 bytes at offset 16.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Txfit00AuditId() As Char '/ Txfit00AuditId 
            ''' <summary>
            ''' Comment is 30 bytes at offset 24, the widest single field in the header. Text longer
            ''' than 30 characters has no room in the record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Txfit00Comment() As Char '/ Txfit00Comment 
            ''' <summary>
            ''' SupRate is 4 bytes at offset 54, the same width as the first table's TaxPct and the
            ''' Eic percents.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00SupRate() As Char '/ Txfit00SupRate 
            ''' <summary>
            ''' WhAllow is 10 bytes at offset 58.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00WhAllow() As Char '/ Txfit00WhAllow 
            ''' <summary>
            ''' The Eic A block starts at offset 68. It holds Min, Max and MaxAmt at 10 bytes each,
            ''' then MinPct and MaxPct at 4 bytes each, for 38 bytes ending at 105. The B block
            ''' repeats the same order and widths, so each B field is 38 bytes past its A
            ''' counterpart.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00EicAMin() As Char '/ Txfit00EicAMin 
            ''' <summary>
            ''' EicAMax spans 78 to 87, right after EicAMin at 68 to 77; its B counterpart EicBMax
            ''' sits 38 bytes later at 116.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00EicAMax() As Char '/ Txfit00EicAMax 
            ''' <summary>
            ''' EicAMaxAmt spans 88 to 97; with Min and Max it forms the 30 bytes of ten-byte values
            ''' that open each Eic block ahead of the two percent fields.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00EicAMaxAmt() As Char '/ Txfit00EicAMaxAmt 
            ''' <summary>
            ''' EicAMinPct is 4 bytes at offset 98. The matching Neic percent fields are 6 bytes, so
            ''' widths cannot be carried across from one to the other.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00EicAMinPct() As Char '/ Txfit00EicAMinPct 
            ''' <summary>
            ''' EicAMaxPct spans 102 to 105, directly after EicAMinPct's four bytes at 98 to 101.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00EicAMaxPct() As Char '/ Txfit00EicAMaxPct 
            ''' <summary>
            ''' The Eic B block starts at 106, which is 68 + 38, and ends at 143.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00EicBMin() As Char '/ Txfit00EicBMin 
            ''' <summary>
            ''' EicBMax spans 116 to 125, which is EicAMax at 78 plus the 38-byte block length.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00EicBMax() As Char '/ Txfit00EicBMax 
            ''' <summary>
            ''' EicBMaxAmt spans 126 to 135, EicAMaxAmt at 88 plus 38.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00EicBMaxAmt() As Char '/ Txfit00EicBMaxAmt 
            ''' <summary>
            ''' EicBMinPct is 4 bytes at 136 to 139, the same width as EicAMinPct at 98; a value
            ''' needing more than four characters has no room here.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00EicBMinPct() As Char '/ Txfit00EicBMinPct 
            ''' <summary>
            ''' EicBMaxPct spans 140 to 143 and is the last Eic field; the Eic section has only an A
            ''' and a B block, 76 bytes in all.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00EicBMaxPct() As Char '/ Txfit00EicBMaxPct 
            ''' <summary>
            ''' 2020MAdjust is at 144 and 2020SAdjust at 154. The fixed header therefore ends at
            ''' 163, and the first table begins at 164.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit002020MAdjust() As Char '/ Txfit002020MAdjust 
            ''' <summary>
            ''' 2020SAdjust has the same ten-byte width as 2020MAdjust, so the pair fills twenty
            ''' bytes; widening either one would move the first table off 164.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit002020SAdjust() As Char '/ Txfit002020SAdjust 
            ''' <summary>
            ''' The first bracket table starts here at offset 164 and is stored column by column
            ''' rather than row by row. It holds 30 one-byte MStat values, then 30 Over, 30 NotOver
            ''' and 30 TaxBase values of 10 bytes each, then 30 TaxPct values of 4 bytes each. A row
            ''' is the set of fields sharing the same suffix across the columns, and those fields
            ''' are never adjacent in the record. For example, row 5 sits at offsets 168, 234, 534,
            ''' 834 and 1110. The table is 30 + 300 + 300 + 300 + 120 = 1050 bytes and ends at 1213.
            ''' The row count is fixed at 30, so an index outside 1 to 30 has no field to land in.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_1() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_2 is the single byte at 165; the same row continues with Over_2 at 204.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_2() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_3 is the byte at 166; TaxPct_3 in the same row is at 1102.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_3() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_4 sits at 167, and NotOver_4 for that row starts at 524.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_4() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_5 is the byte at 168, four bytes after MStat_1 at 164.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_5() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_6 is at 169; Over_6 in the same row starts at 244.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_6() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_7 is at 170; its row's TaxBase_7 starts at 854.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_7() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_8 is at 171; TaxPct_8 for that row is at 1122.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_8() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_9 is at 172 and shares its suffix with NotOver_9 at 574.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_9() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_10 is at 173; Over_10 for row 10 starts at 284.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_10() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_11 is at 174; TaxBase_11 in the same row starts at 894.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_11() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_12 is at 175, and row 12's TaxPct_12 is at 1138.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_12() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_13 is at 176; NotOver_13 of that row starts at 614.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_13() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_14 is at 177; Over_14 in the same row starts at 324.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_14() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_15 is at 178, halfway down the 30 rows; TaxBase_15 starts at 934.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_15() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_16 is at 179; TaxPct_16 for that row is at 1154.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_16() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_17 is at 180; NotOver_17 of the same row starts at 654.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_17() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_18 is at 181; Over_18 starts at 364.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_18() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_19 is at 182; TaxBase_19 for that row starts at 974.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_19() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_20 is at 183; TaxPct_20 is at 1170.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_20() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_21 is at 184; NotOver_21 of the same row starts at 694.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_21() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_22 is at 185; Over_22 starts at 404.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_22() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_23 is at 186; TaxBase_23 starts at 1014.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_23() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_24 is at 187; TaxPct_24 for that row is at 1186.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_24() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_25 is at 188; NotOver_25 starts at 734.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_25() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_26 is at 189; Over_26 in the same row starts at 444.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_26() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_27 is at 190; TaxBase_27 starts at 1054.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_27() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_28 is at 191; TaxPct_28 for that row is at 1202.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_28() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_29 is at 192, one byte before the last status byte; NotOver_29 is at 774.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_29() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' MStat_30 is the last status byte, at 193. The Over column begins immediately after
            ''' it at 194.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit00MStat_30() As Char '/ Txfit00MStat 
            ''' <summary>
            ''' Over_i starts at 194 + 10 × (i − 1), so Over_30 is at 484 and the column ends at
            ''' 493.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_1() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_2 spans 204 to 213, ten bytes after Over_1 at 194.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_2() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_3 spans 214 to 223; the row's status byte is MStat_3 at 166.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_3() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_4 spans 224 to 233; NotOver_4 for the same row is 300 bytes later at 524.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_4() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_5 spans 234 to 243; a value needing more than ten characters has no room in it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_5() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_6 spans 244 to 253, which is 194 + 10 × 5.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_6() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_7 spans 254 to 263; TaxBase_7 in the same row is 600 bytes on at 854.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_7() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_8 spans 264 to 273; its status byte is MStat_8 at 171.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_8() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_9 spans 274 to 283; NotOver_9 for the row is at 574.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_9() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_10 spans 284 to 293, which is 194 + 10 × 9.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_10() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_11 spans 294 to 303; the row's TaxPct_11 is at 1134.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_11() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_12 spans 304 to 313; its status byte is MStat_12 at 175.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_12() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_13 spans 314 to 323; NotOver_13 sits 300 bytes later at 614.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_13() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_14 spans 324 to 333, which is 194 + 10 × 13.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_14() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_15 spans 334 to 343; TaxBase_15 for that row is at 934.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_15() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_16 spans 344 to 353; the matching status byte is MStat_16 at 179.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_16() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_17 spans 354 to 363; NotOver_17 is 300 bytes on at 654.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_17() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_18 spans 364 to 373; TaxPct_18 for the same row is at 1162.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_18() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_19 spans 374 to 383; the row's status byte is MStat_19 at 182.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_19() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_20 spans 384 to 393, which is 194 + 10 × 19.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_20() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_21 spans 394 to 403; NotOver_21 starts at 694.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_21() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_22 spans 404 to 413; TaxBase_22 for that row starts at 1004.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_22() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_23 spans 414 to 423; its status byte is MStat_23 at 186.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_23() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_24 spans 424 to 433; TaxPct_24 for the row is at 1186.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_24() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_25 spans 434 to 443; NotOver_25 sits 300 bytes on at 734.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_25() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_26 spans 444 to 453, which is 194 + 10 × 25.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_26() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_27 spans 454 to 463; TaxBase_27 in the same row starts at 1054.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_27() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_28 spans 464 to 473; the row's status byte is MStat_28 at 191.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_28() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_29 spans 474 to 483; NotOver_29 for the row is at 774.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_29() As Char '/ Txfit00Over 
            ''' <summary>
            ''' Over_30 is the row-30 partner of MStat_30 at 193 and of NotOver_30 at 784.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Over_30() As Char '/ Txfit00Over 
            ''' <summary>
            ''' NotOver_i starts at 494 + 10 × (i − 1). NotOver_i belongs to the same row as Over_i
            ''' and is 300 bytes after it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_1() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_2 spans 504 to 513, 300 bytes after Over_2 at 204.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_2() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_3 spans 514 to 523; TaxBase_3 for the row is 300 bytes on at 814.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_3() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_4 spans 524 to 533, which is 494 + 10 × 3.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_4() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_5 spans 534 to 543; its ten-byte width matches the Over and TaxBase columns.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_5() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_6 spans 544 to 553; Over_6 in the same row is at 244.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_6() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_7 spans 554 to 563; TaxPct_7 for the row is at 1118.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_7() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_8 spans 564 to 573; the row's status byte is MStat_8 at 171.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_8() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_9 spans 574 to 583; TaxBase_9 follows 300 bytes later at 874.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_9() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_10 spans 584 to 593, which is 494 + 10 × 9.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_10() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_11 spans 594 to 603; Over_11 for that row is at 294.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_11() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_12 spans 604 to 613; TaxPct_12 for the same row is at 1138.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_12() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_13 spans 614 to 623; the row's status byte is MStat_13 at 176.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_13() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_14 spans 624 to 633; TaxBase_14 is 300 bytes on at 924.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_14() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_15 spans 634 to 643, halfway down the column's 30 entries.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_15() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_16 spans 644 to 653; Over_16 sits 300 bytes earlier at 344.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_16() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_17 spans 654 to 663; TaxPct_17 for the row is at 1158.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_17() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_18 spans 664 to 673; the status byte for row 18 is at 181.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_18() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_19 spans 674 to 683; TaxBase_19 is at 974.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_19() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_20 spans 684 to 693, which is 494 + 10 × 19.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_20() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_21 spans 694 to 703; Over_21 for the same row is at 394.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_21() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_22 spans 704 to 713; TaxPct_22 is at 1178.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_22() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_23 spans 714 to 723; MStat_23 for the row is at 186.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_23() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_24 spans 724 to 733; TaxBase_24 is 300 bytes on at 1024.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_24() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_25 spans 734 to 743, which is 494 + 10 × 24.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_25() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_26 spans 744 to 753; Over_26 for the row is at 444.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_26() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_27 spans 754 to 763; TaxPct_27 is at 1198.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_27() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_28 spans 764 to 773; MStat_28 for the same row is at 191.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_28() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_29 spans 774 to 783; TaxBase_29 is at 1074.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_29() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' NotOver_30 spans 784 to 793, the last of its column; TaxBase_30 is 300 bytes on at
            ''' 1084.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NotOver_30() As Char '/ Txfit00NotOver 
            ''' <summary>
            ''' TaxBase_i starts at 794 + 10 × (i − 1), again 300 bytes after the NotOver field with
            ''' the same suffix.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_1() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_2 spans 804 to 813, 300 bytes after NotOver_2 at 504.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_2() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_3 spans 814 to 823; TaxPct_3 in the same row is at 1102.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_3() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_4 spans 824 to 833, which is 794 + 10 × 3.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_4() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_5 spans 834 to 843; values longer than ten characters do not fit it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_5() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_6 spans 844 to 853; Over_6 of the row is 600 bytes earlier at 244.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_6() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_7 spans 854 to 863; the row's status byte is MStat_7 at 170.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_7() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_8 spans 864 to 873; TaxPct_8 for the row is at 1122.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_8() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_9 spans 874 to 883, which is 794 + 10 × 8.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_9() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_10 spans 884 to 893; NotOver_10 for the same row is at 584.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_10() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_11 spans 894 to 903; Over_11 is 600 bytes earlier at 294.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_11() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_12 spans 904 to 913; TaxPct_12 for the row is at 1138.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_12() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_13 spans 914 to 923; MStat_13 for the row is at 176.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_13() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_14 spans 924 to 933, which is 794 + 10 × 13.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_14() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_15 spans 934 to 943; NotOver_15 for the same row is at 634.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_15() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_16 spans 944 to 953; Over_16 is at 344.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_16() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_17 spans 954 to 963; TaxPct_17 for the row is at 1158.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_17() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_18 spans 964 to 973; MStat_18 is at 181.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_18() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_19 spans 974 to 983, which is 794 + 10 × 18.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_19() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_20 spans 984 to 993; NotOver_20 for the row is at 684.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_20() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_21 spans 994 to 1003; Over_21 is at 394.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_21() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_22 spans 1004 to 1013; TaxPct_22 for the same row is at 1178.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_22() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_23 spans 1014 to 1023; MStat_23 is at 186.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_23() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_24 spans 1024 to 1033, which is 794 + 10 × 23.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_24() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_25 spans 1034 to 1043; NotOver_25 for the row is at 734.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_25() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_26 spans 1044 to 1053; Over_26 is at 444.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_26() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_27 spans 1054 to 1063; TaxPct_27 for the row is at 1198.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_27() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_28 spans 1064 to 1073; MStat_28 is at 191.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_28() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_29 spans 1074 to 1083, which is 794 + 10 × 28.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_29() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxBase_30 spans 1084 to 1093; row 30's Over_30 is 600 bytes earlier at 484.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00TaxBase_30() As Char '/ Txfit00TaxBase 
            ''' <summary>
            ''' TaxPct values in the first table are 4 bytes wide, so TaxPct_i starts at 1094 + 4 ×
            ''' (i − 1) and TaxPct_30 is at 1210. This is narrower than the 6-byte TaxPct columns of
            ''' the WS and WC tables. Unlike those two tables, this one has no WageExcd column, so
            ''' the first table ends right after this column at 1213.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_1() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_2 spans 1098 to 1101, four bytes after TaxPct_1 at 1094.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_2() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_3 spans 1102 to 1105; the row's status byte is MStat_3 at 166.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_3() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_4 spans 1106 to 1109, which is 1094 + 4 × 3.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_4() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_5 spans 1110 to 1113; a value wider than four characters cannot be stored
            ''' here.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_5() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_6 spans 1114 to 1117; TaxBase_6 for the same row is at 844.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_6() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_7 spans 1118 to 1121; Over_7 for the row is at 254.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_7() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_8 spans 1122 to 1125; NotOver_8 is at 564.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_8() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_9 spans 1126 to 1129, which is 1094 + 4 × 8.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_9() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_10 spans 1130 to 1133; MStat_10 for the row is at 173.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_10() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_11 spans 1134 to 1137; TaxBase_11 is at 894.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_11() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_12 spans 1138 to 1141; Over_12 for the same row is at 304.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_12() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_13 spans 1142 to 1145; NotOver_13 is at 614.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_13() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_14 spans 1146 to 1149, which is 1094 + 4 × 13.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_14() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_15 spans 1150 to 1153; MStat_15 for the row is at 178.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_15() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_16 spans 1154 to 1157; TaxBase_16 is at 944.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_16() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_17 spans 1158 to 1161; Over_17 for the row is at 354.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_17() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_18 spans 1162 to 1165; NotOver_18 is at 664.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_18() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_19 spans 1166 to 1169, which is 1094 + 4 × 18.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_19() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_20 spans 1170 to 1173; MStat_20 for the same row is at 183.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_20() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_21 spans 1174 to 1177; TaxBase_21 is at 994.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_21() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_22 spans 1178 to 1181; Over_22 for the row is at 404.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_22() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_23 spans 1182 to 1185; NotOver_23 is at 714.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_23() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_24 spans 1186 to 1189, which is 1094 + 4 × 23.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_24() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_25 spans 1190 to 1193; MStat_25 for the row is at 188.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_25() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_26 spans 1194 to 1197; TaxBase_26 is at 1044.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_26() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_27 spans 1198 to 1201; Over_27 for the same row is at 454.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_27() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_28 spans 1202 to 1205; NotOver_28 is at 764.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_28() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' TaxPct_29 spans 1206 to 1209, which is 1094 + 4 × 28; Over_29 for the row is at 474.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_29() As Char '/ Txfit00TaxPct 
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00TaxPct_30() As Char '/ Txfit00TaxPct 
            ''' <summary>
            ''' NeicFlag is 2 bytes at offset 1214, directly after the first table.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00NeicFlag() As Char '/ Txfit00NeicFlag 
            ''' <summary>
            ''' The Neic A block starts at offset 1216. It keeps the same five-field order as the
            ''' Eic blocks, but its two percent fields are 6 bytes instead of 4, so each Neic block
            ''' is 42 bytes rather than 38. The A, B and C blocks therefore start at 1216, 1258 and
            ''' 1300.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NeicAMin() As Char '/ Txfit00NeicAMin 
            ''' <summary>
            ''' NeicAMax spans 1226 to 1235, ten bytes after NeicAMin at 1216.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NeicAMax() As Char '/ Txfit00NeicAMax 
            ''' <summary>
            ''' NeicAMaxAmt spans 1236 to 1245, the last ten-byte field of the A block before its
            ''' two six-byte percents.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NeicAMaxAmt() As Char '/ Txfit00NeicAMaxAmt 
            ''' <summary>
            ''' NeicAMinPct is 6 bytes at 1246, and NeicAMaxPct follows at 1252. The Neic B block
            ''' then starts at 1258.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit00NeicAMinPct() As Char '/ Txfit00NeicAMinPct 
            ''' <summary>
            ''' NeicAMaxPct takes six bytes where EicAMaxPct at 102 takes four, so a value formatted
            ''' for one does not fill the other.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit00NeicAMaxPct() As Char '/ Txfit00NeicAMaxPct 
            ''' <summary>
            ''' The Neic B block spans 1258 to 1299.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NeicBMin() As Char '/ Txfit00NeicBMin 
            ''' <summary>
            ''' NeicBMax spans 1268 to 1277, 42 bytes after NeicAMax at 1226.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NeicBMax() As Char '/ Txfit00NeicBMax 
            ''' <summary>
            ''' NeicBMaxAmt spans 1278 to 1287, NeicAMaxAmt at 1236 plus the 42-byte block length.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NeicBMaxAmt() As Char '/ Txfit00NeicBMaxAmt 
            ''' <summary>
            ''' NeicBMinPct is six bytes at 1288 to 1293, the same width as NeicAMinPct at 1246.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit00NeicBMinPct() As Char '/ Txfit00NeicBMinPct 
            ''' <summary>
            ''' NeicBMaxPct spans 1294 to 1299, 42 bytes after NeicAMaxPct at 1252.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit00NeicBMaxPct() As Char '/ Txfit00NeicBMaxPct 
            ''' <summary>
            ''' The Neic C block spans 1300 to 1341. The Neic section has three blocks where the Eic
            ''' section has two.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NeicCMin() As Char '/ Txfit00NeicCMin 
            ''' <summary>
            ''' NeicCMax spans 1310 to 1319, which is NeicAMax at 1226 plus two block lengths of 42.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NeicCMax() As Char '/ Txfit00NeicCMax 
            ''' <summary>
            ''' NeicCMaxAmt spans 1320 to 1329, 84 bytes after NeicAMaxAmt.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NeicCMaxAmt() As Char '/ Txfit00NeicCMaxAmt 
            ''' <summary>
            ''' NeicCMinPct spans 1330 to 1335, six bytes like the other Neic percent fields.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit00NeicCMinPct() As Char '/ Txfit00NeicCMinPct 
            ''' <summary>
            ''' NeicCMaxPct spans 1336 to 1341, 84 bytes after NeicAMaxPct, and is the last Neic
            ''' field.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit00NeicCMaxPct() As Char '/ Txfit00NeicCMaxPct 
            ''' <summary>
            ''' NraFlag is 2 bytes at offset 1342.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit00NraFlag() As Char '/ Txfit00NraFlag 
            ''' <summary>
            ''' NraWageAdj is 10 bytes at offset 1344.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraWageAdj() As Char '/ Txfit00NraWageAdj 
            ''' <summary>
            ''' NraSupRate is 4 bytes at offset 1354, the same width as SupRate at 54.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txfit00NraSupRate() As Char '/ Txfit00NraSupRate 
            ''' <summary>
            ''' The Nra table starts here at offset 1358. It has only 10 rows and no status column,
            ''' just four columns: Over at 1358, NotOver at 1458, TaxBase at 1558 and TaxPct at
            ''' 1658. That is 100 + 100 + 100 + 70 = 370 bytes, ending at 1727. For example, row 4
            ''' is at 1388, 1488, 1588 and 1679. Row numbers 11 to 30, which the other tables have,
            ''' do not exist here.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraOver_1() As Char '/ Txfit00NraOver 
            ''' <summary>
            ''' NraOver_2 spans 1368 to 1377, ten bytes after NraOver_1 at 1358.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraOver_2() As Char '/ Txfit00NraOver 
            ''' <summary>
            ''' NraOver_3 spans 1378 to 1387; NraNotOver_3 for the same row is 100 bytes later at
            ''' 1478.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraOver_3() As Char '/ Txfit00NraOver 
            ''' <summary>
            ''' NraOver_4 spans 1388 to 1397, which is 1358 + 10 × 3.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraOver_4() As Char '/ Txfit00NraOver 
            ''' <summary>
            ''' NraOver_5 spans 1398 to 1407; NraTaxBase_5 is 200 bytes on at 1598.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraOver_5() As Char '/ Txfit00NraOver 
            ''' <summary>
            ''' NraOver_6 spans 1408 to 1417; NraTaxPct_6 for the row is at 1693.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraOver_6() As Char '/ Txfit00NraOver 
            ''' <summary>
            ''' NraOver_7 spans 1418 to 1427; NraNotOver_7 is at 1518.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraOver_7() As Char '/ Txfit00NraOver 
            ''' <summary>
            ''' NraOver_8 spans 1428 to 1437, which is 1358 + 10 × 7.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraOver_8() As Char '/ Txfit00NraOver 
            ''' <summary>
            ''' NraOver_9 spans 1438 to 1447; NraTaxBase_9 for the row is at 1638.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraOver_9() As Char '/ Txfit00NraOver 
            ''' <summary>
            ''' NraOver_10 spans 1448 to 1457; there is no NraOver_11, so row ten is the last Nra
            ''' row.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraOver_10() As Char '/ Txfit00NraOver 
            ''' <summary>
            ''' NraNotOver_i starts at 1458 + 10 × (i − 1), 100 bytes after NraOver_i.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraNotOver_1() As Char '/ Txfit00NraNotOver 
            ''' <summary>
            ''' NraNotOver_2 spans 1468 to 1477, 100 bytes after NraOver_2 at 1368.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraNotOver_2() As Char '/ Txfit00NraNotOver 
            ''' <summary>
            ''' NraNotOver_3 spans 1478 to 1487; NraTaxBase_3 follows 100 bytes on at 1578.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraNotOver_3() As Char '/ Txfit00NraNotOver 
            ''' <summary>
            ''' NraNotOver_4 spans 1488 to 1497, which is 1458 + 10 × 3.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraNotOver_4() As Char '/ Txfit00NraNotOver 
            ''' <summary>
            ''' NraNotOver_5 spans 1498 to 1507; NraTaxPct_5 for the row is at 1686.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraNotOver_5() As Char '/ Txfit00NraNotOver 
            ''' <summary>
            ''' NraNotOver_6 spans 1508 to 1517; NraOver_6 is 100 bytes earlier at 1408.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraNotOver_6() As Char '/ Txfit00NraNotOver 
            ''' <summary>
            ''' NraNotOver_7 spans 1518 to 1527; NraTaxBase_7 is at 1618.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraNotOver_7() As Char '/ Txfit00NraNotOver 
            ''' <summary>
            ''' NraNotOver_8 spans 1528 to 1537, which is 1458 + 10 × 7.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraNotOver_8() As Char '/ Txfit00NraNotOver 
            ''' <summary>
            ''' NraNotOver_9 spans 1538 to 1547; NraTaxPct_9 for the row is at 1714.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraNotOver_9() As Char '/ Txfit00NraNotOver 
            ''' <summary>
            ''' NraNotOver_10 spans 1548 to 1557; NraTaxBase_10 for the same row follows at 1648.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraNotOver_10() As Char '/ Txfit00NraNotOver 
            ''' <summary>
            ''' NraTaxBase_i starts at 1558 + 10 × (i − 1).
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraTaxBase_1() As Char '/ Txfit00NraTaxBase 
            ''' <summary>
            ''' NraTaxBase_2 spans 1568 to 1577, 100 bytes after NraNotOver_2 at 1468.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraTaxBase_2() As Char '/ Txfit00NraTaxBase 
            ''' <summary>
            ''' NraTaxBase_3 spans 1578 to 1587; NraTaxPct_3 for the row is at 1672.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraTaxBase_3() As Char '/ Txfit00NraTaxBase 
            ''' <summary>
            ''' NraTaxBase_4 spans 1588 to 1597, which is 1558 + 10 × 3.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraTaxBase_4() As Char '/ Txfit00NraTaxBase 
            ''' <summary>
            ''' NraTaxBase_5 spans 1598 to 1607; NraOver_5 is 200 bytes earlier at 1398.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraTaxBase_5() As Char '/ Txfit00NraTaxBase 
            ''' <summary>
            ''' NraTaxBase_6 spans 1608 to 1617; NraNotOver_6 is at 1508.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraTaxBase_6() As Char '/ Txfit00NraTaxBase 
            ''' <summary>
            ''' NraTaxBase_7 spans 1618 to 1627; NraTaxPct_7 for the row is at 1700.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraTaxBase_7() As Char '/ Txfit00NraTaxBase 
            ''' <summary>
            ''' NraTaxBase_8 spans 1628 to 1637, which is 1558 + 10 × 7.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraTaxBase_8() As Char '/ Txfit00NraTaxBase 
            ''' <summary>
            ''' NraTaxBase_9 spans 1638 to 1647; NraOver_9 for the same row is at 1438.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraTaxBase_9() As Char '/ Txfit00NraTaxBase 
            ''' <summary>
            ''' NraTaxBase_10 spans 1648 to 1657 and is the last ten-byte entry of the Nra table
            ''' before the seven-byte percents.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00NraTaxBase_10() As Char '/ Txfit00NraTaxBase 
            ''' <summary>
            ''' NraTaxPct values are 7 bytes wide, the widest percent field in the record, so
            ''' NraTaxPct_i starts at 1658 + 7 × (i − 1). NraTaxPct_10 is at 1721 and the Nra table
            ''' ends at 1727. Formatting written for the 4-byte or 6-byte percent fields does not
            ''' fill this width.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend Txfit00NraTaxPct_1() As Char '/ Txfit00NraTaxPct 
            ''' <summary>
            ''' NraTaxPct_2 spans 1665 to 1671, seven bytes after NraTaxPct_1 at 1658.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend Txfit00NraTaxPct_2() As Char '/ Txfit00NraTaxPct 
            ''' <summary>
            ''' NraTaxPct_3 spans 1672 to 1678; NraOver_3 for the row is at 1378.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend Txfit00NraTaxPct_3() As Char '/ Txfit00NraTaxPct 
            ''' <summary>
            ''' NraTaxPct_4 spans 1679 to 1685, which is 1658 + 7 × 3.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend Txfit00NraTaxPct_4() As Char '/ Txfit00NraTaxPct 
            ''' <summary>
            ''' NraTaxPct_5 spans 1686 to 1692; NraNotOver_5 is at 1498.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend Txfit00NraTaxPct_5() As Char '/ Txfit00NraTaxPct 
            ''' <summary>
            ''' NraTaxPct_6 spans 1693 to 1699; NraTaxBase_6 for the same row is at 1608.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend Txfit00NraTaxPct_6() As Char '/ Txfit00NraTaxPct 
            ''' <summary>
            ''' NraTaxPct_7 spans 1700 to 1706, which is 1658 + 7 × 6.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend Txfit00NraTaxPct_7() As Char '/ Txfit00NraTaxPct 
            ''' <summary>
            ''' NraTaxPct_8 spans 1707 to 1713; NraOver_8 for the row is at 1428.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend Txfit00NraTaxPct_8() As Char '/ Txfit00NraTaxPct 
            ''' <summary>
            ''' NraTaxPct_9 spans 1714 to 1720; NraNotOver_9 is at 1538.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend Txfit00NraTaxPct_9() As Char '/ Txfit00NraTaxPct 
            ''' <summary>
            ''' NraTaxPct_10 is seven bytes, so the last Nra row occupies 1448, 1548, 1648 and 1721.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend Txfit00NraTaxPct_10() As Char '/ Txfit00NraTaxPct 
            ''' <summary>
            ''' Nra2020WageAdj is 10 bytes at 1728. It follows the whole Nra table rather than
            ''' sitting next to NraWageAdj at 1344.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit00Nra2020WageAdj() As Char '/ Txfit00Nra2020WageAdj 
            ''' <summary>
            ''' 20WHFlag is 2 bytes at offset 1738, immediately before the WS table.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txfit0020WHFlag() As Char '/ Txfit0020WHFlag 
            ''' <summary>
            ''' The WS table starts here at offset 1740. It has six columns of 30 rows each, in this
            ''' order: MStat (1 byte), Over, NotOver and TaxBase (10 bytes each), TaxPct (6 bytes)
            ''' and WageExcd (10 bytes). That is 30 + 300 + 300 + 300 + 180 + 300 = 1410 bytes,
            ''' ending at 3149. For example, row 3 is at 1742, 1790, 2090, 2390, 2682 and 2870.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_1() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_2 is the byte at 1741; WSOver_2 for the same row starts at 1780.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_2() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_3 is at 1742; its WC counterpart WCMStat_3 is 1410 bytes later at 3152.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_3() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_4 is at 1743; WSNotOver_4 for that row starts at 2100.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_4() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_5 is at 1744; WSTaxBase_5 starts at 2410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_5() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_6 is at 1745; WSTaxPct_6 for the row is at 2700.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_6() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_7 is at 1746; WSWageExcd_7 starts at 2910.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_7() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_8 is at 1747; WCMStat_8 is 1410 bytes on at 3157.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_8() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_9 is at 1748; WSOver_9 starts at 1850.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_9() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_10 is at 1749; WSNotOver_10 for the row starts at 2160.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_10() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_11 is at 1750; WSTaxBase_11 starts at 2470.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_11() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_12 is at 1751; WSTaxPct_12 for the row is at 2736.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_12() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_13 is at 1752; WSWageExcd_13 starts at 2970.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_13() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_14 is at 1753; WCMStat_14 is at 3163.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_14() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_15 is at 1754; WSOver_15 starts at 1910.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_15() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_16 is at 1755; WSNotOver_16 starts at 2220.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_16() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_17 is at 1756; WSTaxBase_17 for the row starts at 2530.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_17() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_18 is at 1757; WSTaxPct_18 is at 2772.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_18() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_19 is at 1758; WSWageExcd_19 starts at 3030.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_19() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_20 is at 1759; WCMStat_20 is 1410 bytes later at 3169.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_20() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_21 is at 1760; WSOver_21 for the row starts at 1970.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_21() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_22 is at 1761; WSNotOver_22 starts at 2280.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_22() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_23 is at 1762; WSTaxBase_23 starts at 2590.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_23() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_24 is at 1763; WSTaxPct_24 for the row is at 2808.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_24() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_25 is at 1764; WSWageExcd_25 starts at 3090.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_25() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_26 is at 1765; WCMStat_26 is at 3175.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_26() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_27 is at 1766; WSOver_27 starts at 2030.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_27() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_28 is at 1767; WSNotOver_28 for the row starts at 2340.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_28() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_29 is at 1768; WSTaxBase_29 starts at 2650.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_29() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSMStat_30 at 1769 closes the 30-byte status column; WSNotOver_30 for the same row
            ''' starts at 2360.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WSMStat_30() As Char '/ Txfit0020WSMStat 
            ''' <summary>
            ''' WSOver_i starts at 1770 + 10 × (i − 1).
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_1() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_2 spans 1780 to 1789; its row's status byte WSMStat_2 is at 1741.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_2() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_3 spans 1790 to 1799; a value longer than ten characters does not fit it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_3() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_4 spans 1800 to 1809; WSNotOver_4 for the same row is 300 bytes on at 2100.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_4() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_5 spans 1810 to 1819; WSTaxBase_5 is 600 bytes on at 2410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_5() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_6 spans 1820 to 1829; WSTaxPct_6 for the row is at 2700.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_6() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_7 spans 1830 to 1839; WSWageExcd_7 is at 2910.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_7() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_8 spans 1840 to 1849; WCOver_8 is 1410 bytes later at 3250.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_8() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_9 spans 1850 to 1859; the status byte WSMStat_9 is at 1748.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_9() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_10 spans 1860 to 1869; WSNotOver_10 is at 2160.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_10() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_11 spans 1870 to 1879; WSTaxBase_11 for the row is at 2470.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_11() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_12 spans 1880 to 1889; WSTaxPct_12 is at 2736.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_12() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_13 spans 1890 to 1899; WSWageExcd_13 for the row is at 2970.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_13() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_14 spans 1900 to 1909; WCOver_14 is at 3310.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_14() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_15 spans 1910 to 1919; WSMStat_15 is at 1754.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_15() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_16 spans 1920 to 1929; WSNotOver_16 for the row is at 2220.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_16() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_17 spans 1930 to 1939; WSTaxBase_17 is at 2530.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_17() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_18 spans 1940 to 1949; WSTaxPct_18 for the row is at 2772.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_18() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_19 spans 1950 to 1959; WSWageExcd_19 is at 3030.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_19() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_20 spans 1960 to 1969; WCOver_20 is 1410 bytes later at 3370.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_20() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_21 spans 1970 to 1979; WSMStat_21 for the row is at 1760.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_21() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_22 spans 1980 to 1989; WSNotOver_22 is at 2280.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_22() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_23 spans 1990 to 1999; WSTaxBase_23 is at 2590.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_23() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_24 spans 2000 to 2009; WSTaxPct_24 for the row is at 2808.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_24() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_25 spans 2010 to 2019; WSWageExcd_25 is at 3090.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_25() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_26 spans 2020 to 2029; WCOver_26 is at 3430.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_26() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_27 spans 2030 to 2039; WSMStat_27 is at 1766.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_27() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_28 spans 2040 to 2049; WSNotOver_28 for the row is at 2340.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_28() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_29 spans 2050 to 2059; WSTaxBase_29 is at 2650.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_29() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSOver_30 spans 2060 to 2069, the last of its column; WSWageExcd_30 for the same row
            ''' is at 3140.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSOver_30() As Char '/ Txfit0020WSOver 
            ''' <summary>
            ''' WSNotOver_i starts at 2070 + 10 × (i − 1).
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_1() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_2 spans 2080 to 2089, 300 bytes after WSOver_2 at 1780.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_2() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_3 spans 2090 to 2099, which is 2070 + 10 × 2.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_3() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_4 spans 2100 to 2109; WSTaxBase_4 is 300 bytes on at 2400.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_4() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_5 spans 2110 to 2119; WSTaxPct_5 for the row is at 2694.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_5() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_6 spans 2120 to 2129; WSWageExcd_6 is at 2900.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_6() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_7 spans 2130 to 2139; WCNotOver_7 is 1410 bytes later at 3540.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_7() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_8 spans 2140 to 2149; the status byte WSMStat_8 is at 1747.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_8() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_9 spans 2150 to 2159; WSOver_9 is at 1850.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_9() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_10 spans 2160 to 2169; WSTaxBase_10 for the row is at 2460.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_10() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_11 spans 2170 to 2179; WSTaxPct_11 is at 2730.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_11() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_12 spans 2180 to 2189; WSWageExcd_12 is at 2960.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_12() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_13 spans 2190 to 2199; WCNotOver_13 is at 3600.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_13() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_14 spans 2200 to 2209; WSMStat_14 for the row is at 1753.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_14() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_15 spans 2210 to 2219; WSOver_15 is at 1910.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_15() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_16 spans 2220 to 2229; WSTaxBase_16 is at 2520.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_16() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_17 spans 2230 to 2239; WSTaxPct_17 for the row is at 2766.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_17() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_18 spans 2240 to 2249; WSWageExcd_18 is at 3020.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_18() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_19 spans 2250 to 2259; WCNotOver_19 is 1410 bytes on at 3660.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_19() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_20 spans 2260 to 2269; WSMStat_20 is at 1759.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_20() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_21 spans 2270 to 2279; WSOver_21 for the row is at 1970.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_21() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_22 spans 2280 to 2289; WSTaxBase_22 is at 2580.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_22() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_23 spans 2290 to 2299; WSTaxPct_23 is at 2802.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_23() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_24 spans 2300 to 2309; WSWageExcd_24 for the row is at 3080.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_24() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_25 spans 2310 to 2319; WCNotOver_25 is at 3720.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_25() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_26 spans 2320 to 2329; WSMStat_26 is at 1765.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_26() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_27 spans 2330 to 2339; WSOver_27 is at 2030.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_27() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_28 spans 2340 to 2349; WSTaxBase_28 for the row is at 2640.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_28() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_29 spans 2350 to 2359; WSTaxPct_29 is at 2838.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_29() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSNotOver_30 spans 2360 to 2369, the last of its column; WCNotOver_30 is 1410 bytes
            ''' later at 3770.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSNotOver_30() As Char '/ Txfit0020WSNotOver 
            ''' <summary>
            ''' WSTaxBase_i starts at 2370 + 10 × (i − 1).
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_1() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_2 spans 2380 to 2389, 300 bytes after WSNotOver_2 at 2080.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_2() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_3 spans 2390 to 2399, which is 2370 + 10 × 2.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_3() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_4 spans 2400 to 2409; WSTaxPct_4 for the same row is at 2688.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_4() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_5 spans 2410 to 2419; WSWageExcd_5 is at 2890.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_5() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_6 spans 2420 to 2429; WCTaxBase_6 is 1410 bytes later at 3830.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_6() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_7 spans 2430 to 2439; the status byte WSMStat_7 is at 1746.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_7() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_8 spans 2440 to 2449; WSOver_8 is 600 bytes earlier at 1840.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_8() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_9 spans 2450 to 2459; WSNotOver_9 is at 2150.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_9() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_10 spans 2460 to 2469; WSTaxPct_10 for the row is at 2724.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_10() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_11 spans 2470 to 2479; WSWageExcd_11 is at 2950.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_11() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_12 spans 2480 to 2489; WCTaxBase_12 is at 3890.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_12() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_13 spans 2490 to 2499; WSMStat_13 for the row is at 1752.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_13() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_14 spans 2500 to 2509; WSOver_14 is at 1900.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_14() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_15 spans 2510 to 2519; WSNotOver_15 is at 2210.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_15() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_16 spans 2520 to 2529; WSTaxPct_16 for the row is at 2760.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_16() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_17 spans 2530 to 2539; WSWageExcd_17 is at 3010.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_17() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_18 spans 2540 to 2549; WCTaxBase_18 is 1410 bytes on at 3950.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_18() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_19 spans 2550 to 2559; WSMStat_19 is at 1758.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_19() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_20 spans 2560 to 2569; WSOver_20 for the row is at 1960.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_20() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_21 spans 2570 to 2579; WSNotOver_21 is at 2270.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_21() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_22 spans 2580 to 2589; WSTaxPct_22 is at 2796.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_22() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_23 spans 2590 to 2599; WSWageExcd_23 for the row is at 3070.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_23() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_24 spans 2600 to 2609; WCTaxBase_24 is at 4010.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_24() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_25 spans 2610 to 2619; WSMStat_25 is at 1764.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_25() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_26 spans 2620 to 2629; WSOver_26 is at 2020.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_26() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_27 spans 2630 to 2639; WSNotOver_27 for the row is at 2330.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_27() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_28 spans 2640 to 2649; WSTaxPct_28 is at 2832.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_28() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_29 spans 2650 to 2659; WSWageExcd_29 is at 3130.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_29() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxBase_30 spans 2660 to 2669; WCTaxBase_30 is 1410 bytes on at 4070.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSTaxBase_30() As Char '/ Txfit0020WSTaxBase 
            ''' <summary>
            ''' WSTaxPct values are 6 bytes, not the 4 bytes of the first table's TaxPct, so
            ''' WSTaxPct_i starts at 2670 + 6 × (i − 1) and WSTaxPct_30 is at 2844.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_1() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_2 spans 2676 to 2681, six bytes after WSTaxPct_1 at 2670.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_2() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_3 spans 2682 to 2687, which is 2670 + 6 × 2.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_3() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_4 spans 2688 to 2693; WSTaxBase_4 for the same row is at 2400.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_4() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_5 spans 2694 to 2699; WSWageExcd_5 is at 2890.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_5() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_6 spans 2700 to 2705; WCTaxPct_6 is 1410 bytes later at 4110.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_6() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_7 spans 2706 to 2711; the status byte WSMStat_7 is at 1746.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_7() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_8 spans 2712 to 2717; WSOver_8 is at 1840.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_8() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_9 spans 2718 to 2723; WSNotOver_9 for the row is at 2150.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_9() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_10 spans 2724 to 2729; WSTaxBase_10 is at 2460.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_10() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_11 spans 2730 to 2735; WSWageExcd_11 is at 2950.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_11() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_12 spans 2736 to 2741; WCTaxPct_12 is at 4146.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_12() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_13 spans 2742 to 2747; WSMStat_13 for the row is at 1752.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_13() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_14 spans 2748 to 2753; WSOver_14 is at 1900.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_14() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_15 spans 2754 to 2759; WSNotOver_15 is at 2210.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_15() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_16 spans 2760 to 2765; WSTaxBase_16 for the row is at 2520.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_16() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_17 spans 2766 to 2771; WSWageExcd_17 is at 3010.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_17() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_18 spans 2772 to 2777; WCTaxPct_18 is 1410 bytes on at 4182.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_18() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_19 spans 2778 to 2783; WSMStat_19 is at 1758.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_19() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_20 spans 2784 to 2789; WSOver_20 for the row is at 1960.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_20() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_21 spans 2790 to 2795; WSNotOver_21 is at 2270.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_21() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_22 spans 2796 to 2801; WSTaxBase_22 is at 2580.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_22() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_23 spans 2802 to 2807; WSWageExcd_23 for the row is at 3070.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_23() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_24 spans 2808 to 2813; WCTaxPct_24 is at 4218.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_24() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_25 spans 2814 to 2819; WSMStat_25 is at 1764.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_25() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_26 spans 2820 to 2825; WSOver_26 is at 2020.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_26() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_27 spans 2826 to 2831; WSNotOver_27 for the row is at 2330.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_27() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_28 spans 2832 to 2837; WSTaxBase_28 is at 2640.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_28() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_29 spans 2838 to 2843; WSWageExcd_29 is at 3130.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_29() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' WSTaxPct_30 belongs to row 30, whose WSOver_30 is at 2060 and WSWageExcd_30 at 3140.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WSTaxPct_30() As Char '/ Txfit0020WSTaxPct 
            ''' <summary>
            ''' The WageExcd column has no counterpart in the first table. WSWageExcd_i starts at
            ''' 2850 + 10 × (i − 1), and WSWageExcd_30 ends the WS table at 3149.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_1() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_2 spans 2860 to 2869, ten bytes after WSWageExcd_1 at 2850.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_2() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_3 spans 2870 to 2879, which is 2850 + 10 × 2.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_3() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_4 spans 2880 to 2889; WSTaxPct_4 for the same row is at 2688.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_4() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_5 spans 2890 to 2899; WCWageExcd_5 is 1410 bytes later at 4300.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_5() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_6 spans 2900 to 2909; the status byte WSMStat_6 is at 1745.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_6() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_7 spans 2910 to 2919; WSOver_7 is at 1830.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_7() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_8 spans 2920 to 2929; WSNotOver_8 for the row is at 2140.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_8() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_9 spans 2930 to 2939; WSTaxBase_9 is at 2450.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_9() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_10 spans 2940 to 2949; WSTaxPct_10 is at 2724.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_10() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_11 spans 2950 to 2959; WCWageExcd_11 is at 4360.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_11() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_12 spans 2960 to 2969; WSMStat_12 for the row is at 1751.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_12() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_13 spans 2970 to 2979; WSOver_13 is at 1890.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_13() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_14 spans 2980 to 2989; WSNotOver_14 is at 2200.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_14() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_15 spans 2990 to 2999; WSTaxBase_15 for the row is at 2510.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_15() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_16 spans 3000 to 3009; WSTaxPct_16 is at 2760.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_16() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_17 spans 3010 to 3019; WCWageExcd_17 is 1410 bytes on at 4420.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_17() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_18 spans 3020 to 3029; WSMStat_18 is at 1757.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_18() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_19 spans 3030 to 3039; WSOver_19 for the row is at 1950.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_19() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_20 spans 3040 to 3049; WSNotOver_20 is at 2260.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_20() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_21 spans 3050 to 3059; WSTaxBase_21 is at 2570.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_21() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_22 spans 3060 to 3069; WSTaxPct_22 for the row is at 2796.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_22() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_23 spans 3070 to 3079; WCWageExcd_23 is at 4480.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_23() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_24 spans 3080 to 3089; WSMStat_24 is at 1763.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_24() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_25 spans 3090 to 3099; WSOver_25 is at 2010.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_25() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_26 spans 3100 to 3109; WSNotOver_26 for the row is at 2310.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_26() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_27 spans 3110 to 3119; WSTaxBase_27 is at 2630.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_27() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_28 spans 3120 to 3129; WSTaxPct_28 is at 2832.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_28() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_29 spans 3130 to 3139; WCWageExcd_29 is 1410 bytes later at 4540.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_29() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' WSWageExcd_30 starts at 3140, making row 30 of the WS table the fields at 1769,
            ''' 2060, 2360, 2660, 2844 and 3140.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WSWageExcd_30() As Char '/ Txfit0020WSWageExcd 
            ''' <summary>
            ''' The WC table starts here at offset 3150. It has the same six columns as the WS
            ''' table, with the same widths and in the same order, so every WC field sits exactly
            ''' 1410 bytes past its WS counterpart. For example, WSOver_3 is at 1790 and WCOver_3 is
            ''' at 3200. A width changed in one of these two tables and not the other makes them
            ''' stop lining up.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_1() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_2 is the byte at 3151, which is WSMStat_2 at 1741 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_2() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_3 is at 3152; WCNotOver_3 for the same row starts at 3500.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_3() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_4 is at 3153; WCTaxBase_4 starts at 3810.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_4() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_5 is at 3154; WCTaxPct_5 for the row is at 4104.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_5() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_6 is at 3155; WCWageExcd_6 starts at 4310.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_6() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_7 is at 3156, which is WSMStat_7 at 1746 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_7() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_8 is at 3157; WCOver_8 for the row starts at 3250.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_8() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_9 is at 3158; WCNotOver_9 starts at 3560.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_9() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_10 is at 3159; WCTaxBase_10 starts at 3870.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_10() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_11 is at 3160; WCTaxPct_11 for the row is at 4140.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_11() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_12 is at 3161; WCWageExcd_12 starts at 4370.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_12() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_13 is at 3162, which is WSMStat_13 at 1752 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_13() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_14 is at 3163; WCOver_14 starts at 3310.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_14() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_15 is at 3164; WCNotOver_15 for the row starts at 3620.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_15() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_16 is at 3165; WCTaxBase_16 starts at 3930.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_16() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_17 is at 3166; WCTaxPct_17 is at 4176.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_17() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_18 is at 3167; WCWageExcd_18 for the row starts at 4430.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_18() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_19 is at 3168, which is WSMStat_19 at 1758 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_19() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_20 is at 3169; WCOver_20 starts at 3370.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_20() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_21 is at 3170; WCNotOver_21 starts at 3680.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_21() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_22 is at 3171; WCTaxBase_22 for the row starts at 3990.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_22() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_23 is at 3172; WCTaxPct_23 is at 4212.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_23() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_24 is at 3173; WCWageExcd_24 starts at 4490.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_24() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_25 is at 3174, which is WSMStat_25 at 1764 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_25() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_26 is at 3175; WCOver_26 for the row starts at 3430.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_26() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_27 is at 3176; WCNotOver_27 starts at 3740.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_27() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_28 is at 3177; WCTaxBase_28 starts at 4050.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_28() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_29 is at 3178; WCTaxPct_29 for the row is at 4248.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_29() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCMStat_30 at 3179 closes the WC status column, matching WSMStat_30 at 1769 plus
            ''' 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Txfit0020WCMStat_30() As Char '/ Txfit0020WCMStat 
            ''' <summary>
            ''' WCOver_i starts at 3180 + 10 × (i − 1), which is WSOver_i + 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_1() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_2 spans 3190 to 3199; WSOver_2 is 1410 bytes earlier at 1780.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_2() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_3 spans 3200 to 3209, which is 3180 + 10 × 2.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_3() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_4 spans 3210 to 3219; WCNotOver_4 for the same row is 300 bytes on at 3510.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_4() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_5 spans 3220 to 3229, which is WSOver_5 at 1810 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_5() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_6 spans 3230 to 3239; WCTaxBase_6 is 600 bytes on at 3830.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_6() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_7 spans 3240 to 3249; the status byte WCMStat_7 is at 3156.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_7() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_8 spans 3250 to 3259; WSOver_8 is at 1840.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_8() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_9 spans 3260 to 3269; WCTaxPct_9 for the row is at 4128.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_9() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_10 spans 3270 to 3279; WCWageExcd_10 is at 4350.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_10() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_11 spans 3280 to 3289, which is WSOver_11 at 1870 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_11() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_12 spans 3290 to 3299; WCNotOver_12 is at 3590.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_12() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_13 spans 3300 to 3309; WCTaxBase_13 for the row is at 3900.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_13() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_14 spans 3310 to 3319; WSOver_14 is at 1900.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_14() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_15 spans 3320 to 3329; WCMStat_15 is at 3164.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_15() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_16 spans 3330 to 3339; WCTaxPct_16 for the row is at 4170.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_16() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_17 spans 3340 to 3349, which is WSOver_17 at 1930 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_17() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_18 spans 3350 to 3359; WCWageExcd_18 is at 4430.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_18() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_19 spans 3360 to 3369; WCNotOver_19 for the row is at 3660.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_19() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_20 spans 3370 to 3379; WSOver_20 is at 1960.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_20() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_21 spans 3380 to 3389; WCTaxBase_21 is at 3980.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_21() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_22 spans 3390 to 3399; WCMStat_22 for the row is at 3171.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_22() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_23 spans 3400 to 3409, which is WSOver_23 at 1990 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_23() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_24 spans 3410 to 3419; WCTaxPct_24 is at 4218.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_24() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_25 spans 3420 to 3429; WCWageExcd_25 for the row is at 4500.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_25() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_26 spans 3430 to 3439; WSOver_26 is at 2020.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_26() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_27 spans 3440 to 3449; WCNotOver_27 is at 3740.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_27() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_28 spans 3450 to 3459; WCTaxBase_28 for the row is at 4050.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_28() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_29 spans 3460 to 3469, which is WSOver_29 at 2050 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_29() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCOver_30 spans 3470 to 3479, the last of its column; its status byte WCMStat_30 is
            ''' at 3179.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCOver_30() As Char '/ Txfit0020WCOver 
            ''' <summary>
            ''' WCNotOver_i starts at 3480 + 10 × (i − 1).
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_1() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_2 spans 3490 to 3499; WSNotOver_2 is 1410 bytes earlier at 2080.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_2() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_3 spans 3500 to 3509, 300 bytes after WCOver_3 at 3200.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_3() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_4 spans 3510 to 3519; WCTaxBase_4 is 300 bytes on at 3810.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_4() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_5 spans 3520 to 3529, which is WSNotOver_5 at 2110 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_5() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_6 spans 3530 to 3539; WCTaxPct_6 for the row is at 4110.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_6() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_7 spans 3540 to 3549; WCWageExcd_7 is at 4320.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_7() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_8 spans 3550 to 3559; WSNotOver_8 is at 2140.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_8() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_9 spans 3560 to 3569; the status byte WCMStat_9 is at 3158.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_9() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_10 spans 3570 to 3579; WCOver_10 for the row is at 3270.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_10() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_11 spans 3580 to 3589, which is WSNotOver_11 at 2170 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_11() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_12 spans 3590 to 3599; WCTaxBase_12 is at 3890.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_12() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_13 spans 3600 to 3609; WCTaxPct_13 for the row is at 4152.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_13() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_14 spans 3610 to 3619; WSNotOver_14 is at 2200.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_14() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_15 spans 3620 to 3629; WCWageExcd_15 is at 4400.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_15() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_16 spans 3630 to 3639; WCMStat_16 for the row is at 3165.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_16() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_17 spans 3640 to 3649, which is WSNotOver_17 at 2230 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_17() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_18 spans 3650 to 3659; WCOver_18 is at 3350.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_18() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_19 spans 3660 to 3669; WCTaxBase_19 for the row is at 3960.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_19() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_20 spans 3670 to 3679; WSNotOver_20 is at 2260.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_20() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_21 spans 3680 to 3689; WCTaxPct_21 is at 4200.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_21() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_22 spans 3690 to 3699; WCWageExcd_22 for the row is at 4470.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_22() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_23 spans 3700 to 3709, which is WSNotOver_23 at 2290 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_23() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_24 spans 3710 to 3719; WCMStat_24 is at 3173.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_24() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_25 spans 3720 to 3729; WCOver_25 for the row is at 3420.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_25() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_26 spans 3730 to 3739; WSNotOver_26 is at 2320.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_26() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_27 spans 3740 to 3749; WCTaxBase_27 is at 4040.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_27() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_28 spans 3750 to 3759; WCTaxPct_28 for the row is at 4242.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_28() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_29 spans 3760 to 3769, which is WSNotOver_29 at 2350 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_29() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCNotOver_30 spans 3770 to 3779, the last of its column; WCTaxBase_30 is 300 bytes
            ''' on at 4070.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCNotOver_30() As Char '/ Txfit0020WCNotOver 
            ''' <summary>
            ''' WCTaxBase_i starts at 3780 + 10 × (i − 1).
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_1() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_2 spans 3790 to 3799; WSTaxBase_2 is 1410 bytes earlier at 2380.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_2() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_3 spans 3800 to 3809; WCTaxPct_3 for the same row is at 4092.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_3() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_4 spans 3810 to 3819, 300 bytes after WCNotOver_4 at 3510.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_4() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_5 spans 3820 to 3829, which is WSTaxBase_5 at 2410 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_5() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_6 spans 3830 to 3839; WCWageExcd_6 is at 4310.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_6() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_7 spans 3840 to 3849; the status byte WCMStat_7 is at 3156.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_7() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_8 spans 3850 to 3859; WSTaxBase_8 is at 2440.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_8() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_9 spans 3860 to 3869; WCOver_9 is 600 bytes earlier at 3260.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_9() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_10 spans 3870 to 3879; WCTaxPct_10 for the row is at 4134.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_10() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_11 spans 3880 to 3889, which is WSTaxBase_11 at 2470 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_11() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_12 spans 3890 to 3899; WCNotOver_12 is at 3590.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_12() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_13 spans 3900 to 3909; WCWageExcd_13 for the row is at 4380.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_13() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_14 spans 3910 to 3919; WSTaxBase_14 is at 2500.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_14() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_15 spans 3920 to 3929; WCMStat_15 is at 3164.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_15() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_16 spans 3930 to 3939; WCOver_16 for the row is at 3330.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_16() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_17 spans 3940 to 3949, which is WSTaxBase_17 at 2530 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_17() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_18 spans 3950 to 3959; WCTaxPct_18 is at 4182.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_18() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_19 spans 3960 to 3969; WCNotOver_19 for the row is at 3660.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_19() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_20 spans 3970 to 3979; WSTaxBase_20 is at 2560.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_20() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_21 spans 3980 to 3989; WCWageExcd_21 is at 4460.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_21() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_22 spans 3990 to 3999; WCMStat_22 for the row is at 3171.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_22() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_23 spans 4000 to 4009, which is WSTaxBase_23 at 2590 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_23() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_24 spans 4010 to 4019; WCOver_24 is at 3410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_24() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_25 spans 4020 to 4029; WCTaxPct_25 for the row is at 4224.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_25() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_26 spans 4030 to 4039; WSTaxBase_26 is at 2620.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_26() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_27 spans 4040 to 4049; WCNotOver_27 is at 3740.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_27() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_28 spans 4050 to 4059; WCWageExcd_28 for the row is at 4530.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_28() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_29 spans 4060 to 4069, which is WSTaxBase_29 at 2650 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_29() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxBase_30 spans 4070 to 4079, the last of its column; WCOver_30 for the same row
            ''' is at 3470.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCTaxBase_30() As Char '/ Txfit0020WCTaxBase 
            ''' <summary>
            ''' WCTaxPct values are 6 bytes wide, as in the WS table, so WCTaxPct_i starts at 4080 +
            ''' 6 × (i − 1).
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_1() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_2 spans 4086 to 4091; WSTaxPct_2 is 1410 bytes earlier at 2676.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_2() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_3 spans 4092 to 4097; WCTaxBase_3 for the same row is at 3800.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_3() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_4 spans 4098 to 4103; WCWageExcd_4 is at 4290.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_4() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_5 spans 4104 to 4109, which is WSTaxPct_5 at 2694 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_5() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_6 spans 4110 to 4115; the status byte WCMStat_6 is at 3155.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_6() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_7 spans 4116 to 4121; WCOver_7 for the row is at 3240.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_7() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_8 spans 4122 to 4127; WSTaxPct_8 is at 2712.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_8() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_9 spans 4128 to 4133; WCNotOver_9 is at 3560.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_9() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_10 spans 4134 to 4139; WCTaxBase_10 for the row is at 3870.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_10() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_11 spans 4140 to 4145, which is WSTaxPct_11 at 2730 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_11() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_12 spans 4146 to 4151; WCWageExcd_12 is at 4370.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_12() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_13 spans 4152 to 4157; WCMStat_13 for the row is at 3162.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_13() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_14 spans 4158 to 4163; WSTaxPct_14 is at 2748.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_14() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_15 spans 4164 to 4169; WCOver_15 is at 3320.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_15() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_16 spans 4170 to 4175; WCNotOver_16 for the row is at 3630.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_16() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_17 spans 4176 to 4181, which is WSTaxPct_17 at 2766 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_17() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_18 spans 4182 to 4187; WCTaxBase_18 is at 3950.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_18() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_19 spans 4188 to 4193; WCWageExcd_19 for the row is at 4440.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_19() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_20 spans 4194 to 4199; WSTaxPct_20 is at 2784.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_20() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_21 spans 4200 to 4205; WCMStat_21 is at 3170.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_21() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_22 spans 4206 to 4211; WCOver_22 for the row is at 3390.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_22() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_23 spans 4212 to 4217, which is WSTaxPct_23 at 2802 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_23() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_24 spans 4218 to 4223; WCNotOver_24 is at 3710.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_24() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_25 spans 4224 to 4229; WCTaxBase_25 for the row is at 4020.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_25() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_26 spans 4230 to 4235; WSTaxPct_26 is at 2820.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_26() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_27 spans 4236 to 4241; WCWageExcd_27 is at 4520.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_27() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_28 spans 4242 to 4247; WCMStat_28 for the row is at 3177.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_28() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_29 spans 4248 to 4253, which is WSTaxPct_29 at 2838 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_29() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCTaxPct_30 spans 4254 to 4259 and closes the 180-byte percent column; WCTaxBase_30
            ''' for its row is at 4070.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txfit0020WCTaxPct_30() As Char '/ Txfit0020WCTaxPct 
            ''' <summary>
            ''' WCWageExcd_i starts at 4260 + 10 × (i − 1).
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_1() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_2 spans 4270 to 4279; WSWageExcd_2 is 1410 bytes earlier at 2860.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_2() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_3 spans 4280 to 4289; WCTaxPct_3 for the same row is at 4092.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_3() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_4 spans 4290 to 4299; the status byte WCMStat_4 is at 3153.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_4() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_5 spans 4300 to 4309, which is WSWageExcd_5 at 2890 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_5() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_6 spans 4310 to 4319; WCOver_6 for the row is at 3230.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_6() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_7 spans 4320 to 4329; WCNotOver_7 is at 3540.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_7() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_8 spans 4330 to 4339; WSWageExcd_8 is at 2920.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_8() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_9 spans 4340 to 4349; WCTaxBase_9 for the row is at 3860.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_9() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_10 spans 4350 to 4359; WCTaxPct_10 is at 4134.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_10() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_11 spans 4360 to 4369, which is WSWageExcd_11 at 2950 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_11() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_12 spans 4370 to 4379; WCMStat_12 for the row is at 3161.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_12() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_13 spans 4380 to 4389; WCOver_13 is at 3300.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_13() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_14 spans 4390 to 4399; WSWageExcd_14 is at 2980.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_14() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_15 spans 4400 to 4409; WCNotOver_15 for the row is at 3620.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_15() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_16 spans 4410 to 4419; WCTaxBase_16 is at 3930.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_16() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_17 spans 4420 to 4429, which is WSWageExcd_17 at 3010 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_17() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_18 spans 4430 to 4439; WCTaxPct_18 for the row is at 4182.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_18() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_19 spans 4440 to 4449; WCMStat_19 is at 3168.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_19() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_20 spans 4450 to 4459; WSWageExcd_20 is at 3040.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_20() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_21 spans 4460 to 4469; WCOver_21 for the row is at 3380.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_21() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_22 spans 4470 to 4479; WCNotOver_22 is at 3690.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_22() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_23 spans 4480 to 4489, which is WSWageExcd_23 at 3070 plus 1410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_23() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_24 spans 4490 to 4499; WCTaxBase_24 for the row is at 4010.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_24() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_25 spans 4500 to 4509; WCTaxPct_25 is at 4224.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_25() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_26 spans 4510 to 4519; WSWageExcd_26 is at 3100.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_26() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_27 spans 4520 to 4529; WCMStat_27 for the row is at 3176.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_27() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_28 spans 4530 to 4539; WCOver_28 is at 3450.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_28() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_29 spans 4540 to 4549; WSWageExcd_29 is 1410 bytes earlier at 3130.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_29() As Char '/ Txfit0020WCWageExcd 
            ''' <summary>
            ''' WCWageExcd_30 is at 4550 and is the last field, so the record ends at byte 4559.
            ''' Appending a field after this one is the only change that leaves every earlier offset
            ''' where it is, although it still changes the total length.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Txfit0020WCWageExcd_30() As Char '/ Txfit0020WCWageExcd 
        End Structure
#End Region

    End Structure

#End Region

#End Region

End Class
