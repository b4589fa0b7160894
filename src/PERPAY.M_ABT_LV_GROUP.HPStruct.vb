Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


#Region "Structures"
    Partial Public Structure M_ABT_LV_GROUP
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width record layout. Each field's order and SizeConst set its byte offset, so
        ''' inserting, reordering or resizing a field shifts every later field and misreads
        ''' existing records. With the default Ansi marshaling each Char takes one byte, and the
        ''' record is 636 bytes wide.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Offset 0, 2 bytes, the first field of the record. The public FromString decodes it
            ''' by a different rule per format: DeflateString with 2, "0" and True for QDBI,
            ''' HPStrToVBStr otherwise.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgDiNo() As Char
            ''' <summary>
            ''' Offsets 2 and 3, read as text in both formats.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgCode() As Char
            ''' <summary>
            ''' The name starts at byte 4, after the two 2-character codes.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgName() As Char
            ''' <summary>
            ''' Offsets 34 to 41, right after the 30-character name that ends at 33.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrName() As Char
            ''' <summary>
            ''' Offsets 42 and 43. Unlike the text fields around it, it is decoded as a number with
            ''' 2 as the second argument: QDBISignedNumToVar for QDBI, COMPToVar otherwise.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgHrsPerDay() As Char
            ''' <summary>
            ''' Offsets 44 and 45, the last field before the bucket names begin at 46.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgHrsDysFlag() As Char
            ''' <summary>
            ''' The ten bucket names take 300 bytes, at offsets 46 through 345. The 8-character
            ''' abbreviations that follow start at offset 346.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_1() As Char
            ''' <summary>
            ''' Bucket name n starts at 46 + 30 × (n − 1). For n = 2 that is 76, and the field ends
            ''' at 105.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_3() As Char
            ''' <summary>
            ''' Bucket 4 starts at 46 + 90 = 136.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_5() As Char
            ''' <summary>
            ''' Bucket 6 starts at 46 + 150 = 196.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_7() As Char
            ''' <summary>
            ''' Bucket 8 starts at 46 + 210 = 256.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_9() As Char
            ''' <summary>
            ''' The tenth name runs from 316 to 345, the last byte before the abbreviations.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_10() As Char
            ''' <summary>
            ''' Abbreviation n starts at 346 + 8 × (n − 1), so the first spans 346 to 353. The
            ''' suffix 1 maps to index 0 of the record's LvgAbbrBcktName array.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_4() As Char
            ''' <summary>
            ''' Abbreviation 5 starts at 346 + 32 = 378.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_9() As Char
            ''' <summary>
            ''' The tenth abbreviation spans 418 to 425, so the service-year fields begin at 426.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_10() As Char
            ''' <summary>
            ''' There are 12 service-year bands, but 10 buckets, pay-stub maps and code groups.
            ''' These counts are part of the layout. From, to and code lists start at offsets
            ''' 426, 450 and 474.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_1() As Char
            ''' <summary>
            ''' SyFrom n starts at 426 + 2 × (n − 1), so _2 is at 428 and _12 at 448. All twelve are
            ''' decoded as unsigned numbers and land at index n − 1 in the record's LvgSyFrom.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_6() As Char
            ''' <summary>
            ''' SyFrom_7 sits at 426 + 12 = 438.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_12() As Char
            ''' <summary>
            ''' SyTo_1 is at 450 and SyTo_12 at 472. SyTo_n, SyFrom_n and SyCode_n share a suffix
            ''' and land at the same index n − 1 in their record arrays, so one band's three values
            ''' stay aligned only while the three runs keep the same count.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_6() As Char
            ''' <summary>
            ''' SyTo_7 sits at 450 + 12 = 462, 24 bytes after SyFrom_7.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_12() As Char
            ''' <summary>
            ''' SyCode_1 is at 474 and SyCode_12 at 496 to 497, ending right before the pay-stub map
            ''' at 498. These are read as text, not numbers.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_6() As Char
            ''' <summary>
            ''' SyCode_7 sits at 474 + 12 = 486, another 24 bytes on.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_12() As Char
            ''' <summary>
            ''' The pay-stub map starts at offset 498 and the 4-character pay rate at 518.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_1() As Char
            ''' <summary>
            ''' Map n starts at 498 + 2 × (n − 1), so _2 is at 500 and _10 at 516.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_6() As Char
            ''' <summary>
            ''' Map 6 is at 498 + 10 = 508.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_10() As Char
            ''' <summary>
            ''' Offsets 518 to 521. The HP branch decodes it with COMP3ToVar and the arguments 5 and
            ''' 2, the QDBI branch with QDBISignedNumToVar and 2, so the field is read by a
            ''' different rule per format.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LvgPayRate() As Char
            ''' <summary>
            ''' The four 10-entry code groups (accrual, reserve, balance, negative flag) run
            ''' back to back from offset 522 to 601, 20 bytes each.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_1() As Char
            ''' <summary>
            ''' Accrual code n is at 522 + 2 × (n − 1), so _2 is at 524 and _10 at 540.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_6() As Char
            ''' <summary>
            ''' Accrual code 6 is at 522 + 10 = 532.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_10() As Char
            ''' <summary>
            ''' The reserve codes start where the accrual codes end, at 542, and run to 561.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_5() As Char
            ''' <summary>
            ''' Reserve code 6 is at 542 + 10 = 552.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_10() As Char
            ''' <summary>
            ''' Balance codes occupy 562 to 581.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_5() As Char
            ''' <summary>
            ''' Balance code 6 is at 562 + 10 = 572.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_10() As Char
            ''' <summary>
            ''' Negative flags occupy 582 to 601. Each is read as text, like the code groups before
            ''' it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_5() As Char
            ''' <summary>
            ''' Negative flag 6 is at 582 + 10 = 592.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_10() As Char
            ''' <summary>
            ''' The audit id, date and time are 4 characters each, at offsets 602, 606 and 610.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LvgAuditId() As Char
            ''' <summary>
            ''' Offsets 606 to 609. It is the only field turned into a date: COMPToVBDate for HP,
            ''' HPUnsignedNumToVBDate for QDBI.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LvgAuditDate() As Char
            ''' <summary>
            ''' Offsets 610 to 613, decoded as a number with 0 as the second argument in both
            ''' branches.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LvgAuditTime() As Char
            ''' <summary>
            ''' These two single-character fields sit at offsets 614 and 615.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend LvgAutoDockFlag() As Char
            ''' <summary>
            ''' Offset 615. With SizeConst 1 the marshaled array holds exactly one character, so the
            ''' public FromString gets a one-character string from it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend LvgRfu() As Char
            ''' <summary>
            ''' The override codes come after the audit and flag fields, not beside the other
            ''' code groups. They fill offsets 616 through 635, the end of the record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_1() As Char
            ''' <summary>
            ''' Override code n is at 616 + 2 × (n − 1), so _2 is at 618 and _10 fills 634 and 635,
            ''' the last two bytes of the record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_5() As Char
            ''' <summary>
            ''' Override code 5 is at 616 + 8 = 624.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_10() As Char

            ''' <summary>
            ''' Serializes this structure into its fixed-width text form. The result has one
            ''' character per marshaled byte, 636 characters for this layout.
            ''' </summary>
            Friend Function AsString() As String
                ' One Try covers sizing, allocation, marshaling and conversion, so any failure in
                ' them reaches the single handler below.
                Try
                    ' Size is the marshaled width, 636 for this layout, and drives both the
                    ' allocation and the copy length.
                    Dim Size As Integer
                    Dim b() As Byte
                    Dim ptr As IntPtr

                    ' SizeOf gives the unmanaged (marshaled) size, not the managed size. That
                    ' is why the buffer matches the record width.
                    Size = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' ReDim sets the upper bound, so Size − 1 gives exactly Size elements: for
                    ' 636, indices 0 through 635.
                    ReDim b(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ' The unmanaged block has the same width as b, so the Copy below fills b
                    ' completely with no bytes left over.
                    ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Size)
                    ' Each Char array is written into its fixed slot in the unmanaged buffer
                    ' in declaration order. That gives the text form the same field positions
                    ' as the layout above.
                    Try
                        ' Under Ansi marshaling each Char is narrowed to one byte in the system
                        ' code page. That is what lets the later byte-to-character step keep every
                        ' field at its offset.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        ' The bytes are copied out before the buffer is freed, so b is the only
                        ' remaining copy once FreeHGlobal runs.
                        System.Runtime.InteropServices.Marshal.Copy(ptr, b, 0, Size)
                    Finally
                        ' This runs whether StructureToPtr or Copy succeeds or throws, so the
                        ' block allocated above is released on both paths before the handler or
                        ' the return is reached.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    ' b holds 636 bytes, so the returned text is 636 characters, each field at the
                    ' offset given on its declaration.
                    Return ByteArrayToString(b)

                Catch ex As Exception
                    ' The error is shown to the user and then raised again, so callers still
                    ' see the failure after the message box closes.
                    MsgBox("Error in Internal AsString.  " &
                           "Class>PERPAY" &
                           " and structure>M_ABT_LV_GROUP" &
                           ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception carries the original message and stack trace only as
                    ' text. Callers cannot catch the original exception type.
                    Throw New System.ApplicationException("Error in Internal AsString.  " &
                           "Class>PERPAY" &
                           " and structure>M_ABT_LV_GROUP" &
                           ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'AsString

            ''' <summary>
            ''' Parses fixed-width text into a new HPStruct. Me is used only for its type and
            ''' marshaled size, and its own fields are not changed. Callers must use the
            ''' returned value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' As in AsString, one handler covers every step, so a marshaling failure surfaces
                ' as the ApplicationException thrown below.
                Try
                    ' Holds the parsed value between the cast and the release of the buffer, so
                    ' the return can follow the FreeHGlobal call.
                    Dim my_regStruct As HPStruct

                    ' Size here only sets the padding width. The read width comes from the type
                    ' passed to PtrToStructure, which gives the same 636.
                    Dim Size As Integer
                    ' ptr will point at a null-terminated ANSI copy of the padded text, one byte
                    ' per character.
                    Dim ptr As IntPtr

                    ' Size is 636 for this layout. PadRight only lengthens, so a longer input is
                    ' copied whole and PtrToStructure still reads just its first 636 bytes.
                    ' Characters past that are ignored.
                    Size = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Each character becomes one byte in the system ANSI code page, so
                    ' character positions in str line up with byte offsets in the layout.
                    ' Characters outside that code page do not come back unchanged.
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' PtrToStructure reads the full marshaled width from ptr whatever the
                    ' length of str. A shorter input is first padded with spaces to 636 characters
                    ' so every field reads from the string.
                    Dim oData As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)

                    ' The marshaled Char arrays are copied into managed arrays here. That is
                    ' why the unmanaged buffer can be freed next.
                    my_regStruct = CType(oData, HPStruct)

                    ' Releases the block StringToHGlobalAnsi allocated. my_regStruct no longer
                    ' depends on it, because the cast step copied its arrays into managed memory.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

                    ' The structure is returned by value, and the caller assigns it, as the public
                    ' FromString does with sHPInt = sHPInt.FromString(str).
                    Return my_regStruct
                Catch ex As Exception
                    ' As in AsString, the error is shown first and then rethrown as an
                    ' ApplicationException that keeps only the message and stack trace text.
                    MsgBox("Error in Internal FromString.  " &
                           "Class>PERPAY" &
                           " and structure>M_ABT_LV_GROUP" &
                           ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    ' The text begins with "Error in Internal FromString", which tells this parse
                    ' failure apart from one in the public FromString, whose message says
                    ' "Public".
                    Throw New System.ApplicationException("Error in Internal FromString.  " &
                           "Class>PERPAY" &
                           " and structure>M_ABT_LV_GROUP" &
                           ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'FromString


#Region "Helper Functions"

            ''' <summary>
            ''' Turns raw record bytes into a string, one character per byte. For a 636-byte
            ''' record the result is 636 characters long.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                ' The Try also covers the size lookup, so a failure there is reported the same way
                ' as a conversion failure.
                Try
                    ' The blank-string fallback below is sized from the marshaled size of
                    ' sHPInt. This size is computed even when byteArray is present.
                    Dim Size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' Only Nothing takes the fallback, which builds Size spaces, 636 for this
                    ' layout, so the caller still gets a record-width string. An empty array is
                    ' not Nothing: the loop runs zero times and an empty string comes back instead
                    ' of a blank record.
                    If Not byteArray Is Nothing Then
                        ' One Append per byte keeps the result length equal to the array length,
                        ' which AsString relies on.
                        Dim rawBuilder As New System.Text.StringBuilder()
                        Dim b As Byte
                        ' Chr maps bytes 0–127 to the same ASCII characters. Bytes 128–255 are
                        ' converted through the current code page, so those characters depend
                        ' on the machine's settings.
                        For Each b In byteArray
                            ' Chr returns a single Char, so each byte adds exactly one character.
                            ' Byte 65 becomes "A" and byte 32 a space.
                            rawBuilder.Append(Chr(b))
                        Next
                        ' For AsString's 636-byte buffer this returns 636 characters.
                        Return rawBuilder.ToString
                    Else
                        'Modded to return a string in the right size when there is no data
                        Return New [String](Space(1), Size)
                    End If
                Catch ex As Exception
                    ' Same pattern as the other helpers: the error is shown, then rethrown
                    ' with its message and stack trace as text.
                    MsgBox("Error in ByteArrayToString.  " &
                           "Class>PERPAY" &
                           " and structure>M_ABT_LV_GROUP" &
                           ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    ' When the call comes from AsString, the exception thrown here is caught by
                    ' AsString's handler, which shows a second message box and wraps it once more.
                    ' The text names ByteArrayToString, so the inner failure stays identifiable.
                    Throw New System.ApplicationException("Error in ByteArrayToString.  " &
                           "Class>PERPAY" &
                           " and structure>M_ABT_LV_GROUP" &
                           ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces UTF-16 bytes, not the one-byte-per-character record layout. A
            ''' 636-character record becomes 1272 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' GetBytes is the only step here that can fail. A null str makes it throw
                ' ArgumentNullException, which the handler turns into an ApplicationException.
                Try
                    ' UnicodeEncoding defaults to little-endian. GetBytes adds no byte-order
                    ' mark.
                    Dim enc As New System.Text.UnicodeEncoding()
                    ' Each character becomes two bytes, low byte first, so "AB" becomes 41 00 42
                    ' 00. The output is always twice the string length.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    ' The error is shown first and then rethrown as an ApplicationException
                    ' that keeps only the message and stack trace text.
                    MsgBox("Error in StringToByteArray.  " &
                           "Class>PERPAY" &
                           " and structure>M_ABT_LV_GROUP" &
                           ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    ' The message names StringToByteArray, so its failures can be told apart from
                    ' those of the other helpers.
                    Throw New System.ApplicationException("Error in StringToByteArray.  " &
                           "Class>PERPAY" &
                           " and structure>M_ABT_LV_GROUP" &
                           ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

        End Structure 'HPStruct


#Region "Functions"

        ''' <summary>
        ''' Converts a string to an object
        ''' </summary>
        ''' <param name="str">The string to convert to an object</param>
        ''' <param name="DataFormatString">The string containing the format of the object being passed</param>
        ''' <returns>Object converted (or null if error/cannot convert)</returns>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' NOTE: DATAFORMATSTRING is used to specify the type of object to populate... This way we can refer to other
            '       records in the file verses only being able to format the same record type (would be needed to format
            '       record with child records (ex: main record and any sub-records (lookup records))

            Return FromString(str, DataFormatString)
        End Function ' StringToObject

        ''' <summary>
        ''' Reads one fixed-width record into a new M_ABT_LV_GROUP, the reverse of AsString: each field
        ''' is read with the decoder that matches the encoder AsString writes it with. "QDBI"
        ''' (trimmed, any case) selects the QDBI layout and any other value the HP layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_ABT_LV_GROUP
            ' A failure converting any one field abandons rec. The caller gets an exception and
            ' never a half-filled record.
            Try
                ' Fields are written into this new value, not into Me. The indexed writes below
                ' need its arrays to hold at least 10 entries, and 12 for the three service-year
                ' arrays.
                Dim rec As New M_ABT_LV_GROUP(Nothing)
                ' The format is compared after upper-casing and trimming both ends. " qdbi "
                ' becomes "QDBI" and matches, while "QDBI2" or "Q DBI" does not.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The raw parse must come first, because every following line reads from
                        ' sQDBIInt. FromString returns a new value, so it is assigned back, and
                        ' afterwards sQDBIInt holds the raw fields of the last QDBI record read.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The division number uses DeflateString with 2, "0" and True here but
                        ' HPStrToVBStr in the HP branch, so this field is decoded by a different
                        ' rule depending on the format.
                        rec.LvgDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.LvgDiNo), 2, "0", True)
                        ' New String over a Char array makes a string as long as the array, 2
                        ' characters here, before HPStrToVBStr converts it.
                        rec.LvgCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgCode))
                        rec.LvgName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgName))
                        rec.LvgAbbrName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgAbbrName))
                        ' Hours per day gets a signed numeric decode with 2 as the second
                        ' argument. The HP branch uses COMPToVar with the same 2.
                        rec.LvgHrsPerDay = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LvgHrsPerDay), 2)
                        rec.LvgHrsDysFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgHrsDysFlag))
                        ' The raw fields are numbered from 1 and the record arrays from 0, so _1
                        ' goes to index 0 and _10 to index 9 in every group.
                        rec.LvgBucketName(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgBucketName_1))
                        rec.LvgBucketName(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgBucketName_2))
                        rec.LvgBucketName(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgBucketName_3))
                        rec.LvgBucketName(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgBucketName_4))
                        rec.LvgBucketName(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgBucketName_5))
                        rec.LvgBucketName(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgBucketName_6))
                        rec.LvgBucketName(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgBucketName_7))
                        rec.LvgBucketName(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgBucketName_8))
                        rec.LvgBucketName(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgBucketName_9))
                        rec.LvgBucketName(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgBucketName_10))
                        ' Abbreviations follow the same 1-to-0 shift and are decoded as text like
                        ' the names.
                        rec.LvgAbbrBcktName(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgAbbrBcktName_1))
                        rec.LvgAbbrBcktName(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgAbbrBcktName_2))
                        rec.LvgAbbrBcktName(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgAbbrBcktName_3))
                        rec.LvgAbbrBcktName(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgAbbrBcktName_4))
                        rec.LvgAbbrBcktName(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgAbbrBcktName_5))
                        rec.LvgAbbrBcktName(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgAbbrBcktName_6))
                        rec.LvgAbbrBcktName(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgAbbrBcktName_7))
                        rec.LvgAbbrBcktName(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgAbbrBcktName_8))
                        rec.LvgAbbrBcktName(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgAbbrBcktName_9))
                        rec.LvgAbbrBcktName(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgAbbrBcktName_10))
                        ' The twelve service-year starts are decoded as unsigned numbers with 0 as
                        ' the second argument, the same call the HP branch uses for these fields.
                        rec.LvgSyFrom(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyFrom_1), 0)
                        rec.LvgSyFrom(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyFrom_2), 0)
                        rec.LvgSyFrom(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyFrom_3), 0)
                        rec.LvgSyFrom(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyFrom_4), 0)
                        rec.LvgSyFrom(4) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyFrom_5), 0)
                        rec.LvgSyFrom(5) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyFrom_6), 0)
                        rec.LvgSyFrom(6) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyFrom_7), 0)
                        rec.LvgSyFrom(7) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyFrom_8), 0)
                        rec.LvgSyFrom(8) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyFrom_9), 0)
                        rec.LvgSyFrom(9) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyFrom_10), 0)
                        rec.LvgSyFrom(10) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyFrom_11), 0)
                        rec.LvgSyFrom(11) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyFrom_12), 0)
                        ' The ends use the same decoder. Index k of LvgSyFrom, LvgSyTo and
                        ' LvgSyCode describes one band, so these three runs must stay in step.
                        rec.LvgSyTo(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyTo_1), 0)
                        rec.LvgSyTo(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyTo_2), 0)
                        rec.LvgSyTo(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyTo_3), 0)
                        rec.LvgSyTo(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyTo_4), 0)
                        rec.LvgSyTo(4) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyTo_5), 0)
                        rec.LvgSyTo(5) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyTo_6), 0)
                        rec.LvgSyTo(6) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyTo_7), 0)
                        rec.LvgSyTo(7) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyTo_8), 0)
                        rec.LvgSyTo(8) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyTo_9), 0)
                        rec.LvgSyTo(9) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyTo_10), 0)
                        rec.LvgSyTo(10) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyTo_11), 0)
                        rec.LvgSyTo(11) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgSyTo_12), 0)
                        ' Band codes are text, decoded with HPStrToVBStr like the names.
                        rec.LvgSyCode(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgSyCode_1))
                        rec.LvgSyCode(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgSyCode_2))
                        rec.LvgSyCode(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgSyCode_3))
                        rec.LvgSyCode(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgSyCode_4))
                        rec.LvgSyCode(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgSyCode_5))
                        rec.LvgSyCode(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgSyCode_6))
                        rec.LvgSyCode(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgSyCode_7))
                        rec.LvgSyCode(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgSyCode_8))
                        rec.LvgSyCode(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgSyCode_9))
                        rec.LvgSyCode(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgSyCode_10))
                        rec.LvgSyCode(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgSyCode_11))
                        rec.LvgSyCode(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgSyCode_12))
                        ' Pay-stub map entries are unsigned numbers, with the same decoder and 0
                        ' argument as the service-year fields.
                        rec.LvgPaystubMap(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgPaystubMap_1), 0)
                        rec.LvgPaystubMap(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgPaystubMap_2), 0)
                        rec.LvgPaystubMap(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgPaystubMap_3), 0)
                        rec.LvgPaystubMap(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgPaystubMap_4), 0)
                        rec.LvgPaystubMap(4) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgPaystubMap_5), 0)
                        rec.LvgPaystubMap(5) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgPaystubMap_6), 0)
                        rec.LvgPaystubMap(6) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgPaystubMap_7), 0)
                        rec.LvgPaystubMap(7) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgPaystubMap_8), 0)
                        rec.LvgPaystubMap(8) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgPaystubMap_9), 0)
                        rec.LvgPaystubMap(9) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgPaystubMap_10), 0)
                        ' The pay rate uses QDBISignedNumToVar with 2 here, while the HP branch
                        ' uses COMP3ToVar with 5 and 2 on its LvgPayRate field.
                        rec.LvgPayRate = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LvgPayRate), 2)
                        ' The four code groups are read in record order, accrual, reserve,
                        ' balance, then negative flag, each as text.
                        rec.LvgRcAcr(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcAcr_1))
                        rec.LvgRcAcr(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcAcr_2))
                        rec.LvgRcAcr(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcAcr_3))
                        rec.LvgRcAcr(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcAcr_4))
                        rec.LvgRcAcr(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcAcr_5))
                        rec.LvgRcAcr(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcAcr_6))
                        rec.LvgRcAcr(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcAcr_7))
                        rec.LvgRcAcr(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcAcr_8))
                        rec.LvgRcAcr(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcAcr_9))
                        rec.LvgRcAcr(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcAcr_10))
                        ' Reserve codes, indexes 0 to 9, with the same mapping as the accrual
                        ' codes.
                        rec.LvgRcRes(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcRes_1))
                        rec.LvgRcRes(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcRes_2))
                        rec.LvgRcRes(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcRes_3))
                        rec.LvgRcRes(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcRes_4))
                        rec.LvgRcRes(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcRes_5))
                        rec.LvgRcRes(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcRes_6))
                        rec.LvgRcRes(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcRes_7))
                        rec.LvgRcRes(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcRes_8))
                        rec.LvgRcRes(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcRes_9))
                        rec.LvgRcRes(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcRes_10))
                        ' Balance codes, with the same 1-to-0 mapping.
                        rec.LvgRcBal(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcBal_1))
                        rec.LvgRcBal(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcBal_2))
                        rec.LvgRcBal(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcBal_3))
                        rec.LvgRcBal(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcBal_4))
                        rec.LvgRcBal(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcBal_5))
                        rec.LvgRcBal(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcBal_6))
                        rec.LvgRcBal(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcBal_7))
                        rec.LvgRcBal(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcBal_8))
                        rec.LvgRcBal(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcBal_9))
                        rec.LvgRcBal(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcBal_10))
                        ' Negative flags are decoded as text, like the codes before them.
                        rec.LvgNegativeFlag(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgNegativeFlag_1))
                        rec.LvgNegativeFlag(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgNegativeFlag_2))
                        rec.LvgNegativeFlag(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgNegativeFlag_3))
                        rec.LvgNegativeFlag(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgNegativeFlag_4))
                        rec.LvgNegativeFlag(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgNegativeFlag_5))
                        rec.LvgNegativeFlag(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgNegativeFlag_6))
                        rec.LvgNegativeFlag(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgNegativeFlag_7))
                        rec.LvgNegativeFlag(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgNegativeFlag_8))
                        rec.LvgNegativeFlag(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgNegativeFlag_9))
                        rec.LvgNegativeFlag(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgNegativeFlag_10))
                        ' The audit id is text. The date and time after it are numeric.
                        rec.LvgAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgAuditId))
                        ' The audit date is the only field decoded to a date, here with
                        ' HPUnsignedNumToVBDate and in the HP branch with COMPToVBDate.
                        rec.LvgAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.LvgAuditDate))
                        ' The audit time uses the unsigned decoder with 0 as the second argument.
                        ' The HP branch uses COMPToVar with 0.
                        rec.LvgAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LvgAuditTime), 0)
                        ' The auto-dock flag and the field after it come from one-character
                        ' arrays, so the strings passed on are one character long.
                        rec.LvgAutoDockFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgAutoDockFlag))
                        rec.LvgRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRfu))
                        ' The override codes come last in the layout and are read last, with the
                        ' same 1-to-0 index shift.
                        rec.LvgRcOvr(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcOvr_1))
                        rec.LvgRcOvr(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcOvr_2))
                        rec.LvgRcOvr(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcOvr_3))
                        rec.LvgRcOvr(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcOvr_4))
                        rec.LvgRcOvr(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcOvr_5))
                        rec.LvgRcOvr(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcOvr_6))
                        rec.LvgRcOvr(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcOvr_7))
                        rec.LvgRcOvr(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcOvr_8))
                        rec.LvgRcOvr(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcOvr_9))
                        rec.LvgRcOvr(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvgRcOvr_10))
                    ' Any other format, including an empty or null one, falls here and is read as
                    ' the HP layout.
                    Case Else
                        ' HPStruct.FromString pads a short string to the record width, so a short
                        ' input still yields every field, as spaces. Afterwards sHPInt holds the
                        ' raw fields of the last HP record read.
                        sHPInt = sHPInt.FromString(str)
                        ' Here the division number is plain text through HPStrToVBStr.
                        rec.LvgDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgDiNo))
                        rec.LvgCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgCode))
                        rec.LvgName = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgName))
                        rec.LvgAbbrName = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgAbbrName))
                        ' COMPToVar with 2 takes the place of the QDBI branch's signed decoder for
                        ' hours per day.
                        rec.LvgHrsPerDay = QSSHPNET.COMPToVar(New String(sHPInt.LvgHrsPerDay), 2)
                        rec.LvgHrsDysFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgHrsDysFlag))
                        ' Names, abbreviations and codes below decode exactly as in the QDBI
                        ' branch, only from sHPInt.
                        rec.LvgBucketName(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgBucketName_1))
                        rec.LvgBucketName(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgBucketName_2))
                        rec.LvgBucketName(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgBucketName_3))
                        rec.LvgBucketName(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgBucketName_4))
                        rec.LvgBucketName(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgBucketName_5))
                        rec.LvgBucketName(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgBucketName_6))
                        rec.LvgBucketName(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgBucketName_7))
                        rec.LvgBucketName(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgBucketName_8))
                        rec.LvgBucketName(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgBucketName_9))
                        rec.LvgBucketName(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgBucketName_10))
                        rec.LvgAbbrBcktName(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgAbbrBcktName_1))
                        rec.LvgAbbrBcktName(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgAbbrBcktName_2))
                        rec.LvgAbbrBcktName(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgAbbrBcktName_3))
                        rec.LvgAbbrBcktName(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgAbbrBcktName_4))
                        rec.LvgAbbrBcktName(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgAbbrBcktName_5))
                        rec.LvgAbbrBcktName(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgAbbrBcktName_6))
                        rec.LvgAbbrBcktName(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgAbbrBcktName_7))
                        rec.LvgAbbrBcktName(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgAbbrBcktName_8))
                        rec.LvgAbbrBcktName(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgAbbrBcktName_9))
                        rec.LvgAbbrBcktName(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgAbbrBcktName_10))
                        ' Service-year starts come from offsets 426 to 449, decoded with
                        ' HPUnsignedNumToVar and 0.
                        rec.LvgSyFrom(0) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyFrom_1), 0)
                        rec.LvgSyFrom(1) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyFrom_2), 0)
                        rec.LvgSyFrom(2) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyFrom_3), 0)
                        rec.LvgSyFrom(3) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyFrom_4), 0)
                        rec.LvgSyFrom(4) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyFrom_5), 0)
                        rec.LvgSyFrom(5) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyFrom_6), 0)
                        rec.LvgSyFrom(6) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyFrom_7), 0)
                        rec.LvgSyFrom(7) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyFrom_8), 0)
                        rec.LvgSyFrom(8) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyFrom_9), 0)
                        rec.LvgSyFrom(9) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyFrom_10), 0)
                        rec.LvgSyFrom(10) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyFrom_11), 0)
                        rec.LvgSyFrom(11) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyFrom_12), 0)
                        ' Service-year ends come from 450 to 473, aligned by index with the starts
                        ' above.
                        rec.LvgSyTo(0) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyTo_1), 0)
                        rec.LvgSyTo(1) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyTo_2), 0)
                        rec.LvgSyTo(2) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyTo_3), 0)
                        rec.LvgSyTo(3) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyTo_4), 0)
                        rec.LvgSyTo(4) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyTo_5), 0)
                        rec.LvgSyTo(5) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyTo_6), 0)
                        rec.LvgSyTo(6) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyTo_7), 0)
                        rec.LvgSyTo(7) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyTo_8), 0)
                        rec.LvgSyTo(8) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyTo_9), 0)
                        rec.LvgSyTo(9) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyTo_10), 0)
                        rec.LvgSyTo(10) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyTo_11), 0)
                        rec.LvgSyTo(11) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgSyTo_12), 0)
                        ' Band codes come from offsets 474 to 497.
                        rec.LvgSyCode(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgSyCode_1))
                        rec.LvgSyCode(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgSyCode_2))
                        rec.LvgSyCode(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgSyCode_3))
                        rec.LvgSyCode(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgSyCode_4))
                        rec.LvgSyCode(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgSyCode_5))
                        rec.LvgSyCode(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgSyCode_6))
                        rec.LvgSyCode(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgSyCode_7))
                        rec.LvgSyCode(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgSyCode_8))
                        rec.LvgSyCode(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgSyCode_9))
                        rec.LvgSyCode(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgSyCode_10))
                        rec.LvgSyCode(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgSyCode_11))
                        rec.LvgSyCode(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgSyCode_12))
                        ' Pay-stub map entries come from offsets 498 to 517.
                        rec.LvgPaystubMap(0) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgPaystubMap_1), 0)
                        rec.LvgPaystubMap(1) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgPaystubMap_2), 0)
                        rec.LvgPaystubMap(2) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgPaystubMap_3), 0)
                        rec.LvgPaystubMap(3) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgPaystubMap_4), 0)
                        rec.LvgPaystubMap(4) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgPaystubMap_5), 0)
                        rec.LvgPaystubMap(5) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgPaystubMap_6), 0)
                        rec.LvgPaystubMap(6) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgPaystubMap_7), 0)
                        rec.LvgPaystubMap(7) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgPaystubMap_8), 0)
                        rec.LvgPaystubMap(8) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgPaystubMap_9), 0)
                        rec.LvgPaystubMap(9) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.LvgPaystubMap_10), 0)
                        ' The pay rate at 518 to 521 is the one field read by COMP3ToVar, with 5
                        ' and 2 as its further arguments.
                        rec.LvgPayRate = QSSHPNET.COMP3ToVar(New String(sHPInt.LvgPayRate), 5, 2)
                        ' Accrual codes start at 522. The reserve, balance and negative-flag
                        ' groups follow in 20-byte steps.
                        rec.LvgRcAcr(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcAcr_1))
                        rec.LvgRcAcr(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcAcr_2))
                        rec.LvgRcAcr(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcAcr_3))
                        rec.LvgRcAcr(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcAcr_4))
                        rec.LvgRcAcr(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcAcr_5))
                        rec.LvgRcAcr(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcAcr_6))
                        rec.LvgRcAcr(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcAcr_7))
                        rec.LvgRcAcr(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcAcr_8))
                        rec.LvgRcAcr(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcAcr_9))
                        rec.LvgRcAcr(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcAcr_10))
                        rec.LvgRcRes(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcRes_1))
                        rec.LvgRcRes(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcRes_2))
                        rec.LvgRcRes(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcRes_3))
                        rec.LvgRcRes(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcRes_4))
                        rec.LvgRcRes(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcRes_5))
                        rec.LvgRcRes(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcRes_6))
                        rec.LvgRcRes(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcRes_7))
                        rec.LvgRcRes(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcRes_8))
                        rec.LvgRcRes(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcRes_9))
                        rec.LvgRcRes(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcRes_10))
                        rec.LvgRcBal(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcBal_1))
                        rec.LvgRcBal(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcBal_2))
                        rec.LvgRcBal(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcBal_3))
                        rec.LvgRcBal(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcBal_4))
                        rec.LvgRcBal(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcBal_5))
                        rec.LvgRcBal(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcBal_6))
                        rec.LvgRcBal(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcBal_7))
                        rec.LvgRcBal(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcBal_8))
                        rec.LvgRcBal(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcBal_9))
                        rec.LvgRcBal(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcBal_10))
                        rec.LvgNegativeFlag(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgNegativeFlag_1))
                        rec.LvgNegativeFlag(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgNegativeFlag_2))
                        rec.LvgNegativeFlag(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgNegativeFlag_3))
                        rec.LvgNegativeFlag(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgNegativeFlag_4))
                        rec.LvgNegativeFlag(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgNegativeFlag_5))
                        rec.LvgNegativeFlag(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgNegativeFlag_6))
                        rec.LvgNegativeFlag(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgNegativeFlag_7))
                        rec.LvgNegativeFlag(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgNegativeFlag_8))
                        rec.LvgNegativeFlag(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgNegativeFlag_9))
                        rec.LvgNegativeFlag(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgNegativeFlag_10))
                        rec.LvgAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgAuditId))
                        ' The audit date at 606 to 609 goes through COMPToVBDate.
                        rec.LvgAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.LvgAuditDate))
                        ' The audit time at 610 to 613 goes through COMPToVar with 0.
                        rec.LvgAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.LvgAuditTime), 0)
                        rec.LvgAutoDockFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgAutoDockFlag))
                        rec.LvgRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRfu))
                        ' Override codes come from offsets 616 to 635, the end of the record.
                        rec.LvgRcOvr(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcOvr_1))
                        rec.LvgRcOvr(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcOvr_2))
                        rec.LvgRcOvr(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcOvr_3))
                        rec.LvgRcOvr(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcOvr_4))
                        rec.LvgRcOvr(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcOvr_5))
                        rec.LvgRcOvr(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcOvr_6))
                        rec.LvgRcOvr(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcOvr_7))
                        rec.LvgRcOvr(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcOvr_8))
                        rec.LvgRcOvr(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcOvr_9))
                        rec.LvgRcOvr(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvgRcOvr_10))
                End Select
                ' Both branches return the same type, so the result does not show which layout was
                ' used to read it.
                Return rec
            Catch ex As Exception
                ' The message box is shown before the throw, so an interactive user sees the
                ' failure even if a caller then handles the exception.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The original exception type is lost. Callers that catch ApplicationException see
                ' every failure from either branch in that one form.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Converts an object to a string
        ''' </summary>
        ''' <param name="obj">The object to convert to a string</param>
        ''' <param name="DataFormatString">The string containing the format of the object being passed</param>
        ''' <returns>String converted (empty string means error/cannot convert)</returns>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The text is produced from this structure's own current value through AsString
            ' with the given format string.
            Return AsString(DataFormatString)
        End Function ' ObjectToString

#End Region 'Functions

    End Structure 'M_ABT_LV_GROUP
#End Region 'Structures
End Class
