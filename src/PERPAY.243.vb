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
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgCode() As Char
            ''' <summary>
            ''' The name starts at byte 4, after the two 2-character codes.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgName() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrName() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgHrsPerDay() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgHrsDysFlag() As Char
            ''' <summary>
            ''' The ten bucket names take 300 bytes, at offsets 46 through 345. The 8-character
            ''' abbreviations that follow start at offset 346.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend LvgBucketName_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend LvgAbbrBcktName_10() As Char
            ''' <summary>
            ''' There are 12 service-year bands, but 10 buckets, pay-stub maps and code groups.
            ''' These counts are part of the layout. From, to and code lists start at offsets
            ''' 426, 450 and 474.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyFrom_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyTo_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgSyCode_6() As Char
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
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgPaystubMap_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LvgPayRate() As Char
            ''' <summary>
            ''' The four 10-entry code groups (accrual, reserve, balance, negative flag) run
            ''' back to back from offset 522 to 601, 20 bytes each.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcAcr_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcRes_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcBal_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgNegativeFlag_10() As Char
            ''' <summary>
            ''' The audit id, date and time are 4 characters each, at offsets 602, 606 and 610.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LvgAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LvgAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LvgAuditTime() As Char
            ''' <summary>
            ''' These two single-character fields sit at offsets 614 and 615.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend LvgAutoDockFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend LvgRfu() As Char
            ''' <summary>
            ''' The override codes come after the audit and flag fields, not beside the other
            ''' code groups. They fill offsets 616 through 635, the end of the record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvgRcOvr_5() As Char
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
                Try
                    Dim Size As Integer
                    Dim b() As Byte
                    Dim ptr As IntPtr

                    ' SizeOf gives the unmanaged (marshaled) size, not the managed size. That
                    ' is why the buffer matches the record width.
                    Size = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim b(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Size)
                    ' Each Char array is written into its fixed slot in the unmanaged buffer
                    ' in declaration order. That gives the text form the same field positions
                    ' as the layout above.
                    System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                    ' The bytes are copied out before the buffer is freed, so b is the only
                    ' remaining copy once FreeHGlobal runs.
                    System.Runtime.InteropServices.Marshal.Copy(ptr, b, 0, Size)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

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
                Try
                    Dim my_regStruct As HPStruct

                    Dim Size As Integer
                    Dim ptr As IntPtr

                    Size = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Each character becomes one byte in the system ANSI code page, so
                    ' character positions in str line up with byte offsets in the layout.
                    ' Characters outside that code page do not come back unchanged.
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str)
                    ' PtrToStructure reads the full marshaled width from ptr whatever the
                    ' length of str. The input is expected to hold at least 636 characters so
                    ' every field reads from the string.
                    Dim oData As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)

                    ' The marshaled Char arrays are copied into managed arrays here. That is
                    ' why the unmanaged buffer can be freed next.
                    my_regStruct = CType(oData, HPStruct)

                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

                    Return my_regStruct
                Catch ex As Exception
                    ' As in AsString, the error is shown first and then rethrown as an
                    ' ApplicationException that keeps only the message and stack trace text.
                    MsgBox("Error in Internal FromString.  " &
                           "Class>PERPAY" &
                           " and structure>M_ABT_LV_GROUP" &
                           ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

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
                Try
                    ' The blank-string fallback below is sized from the marshaled size of
                    ' sHPInt. This size is computed even when byteArray is present.
                    Dim Size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If Not byteArray Is Nothing Then
                        Dim rawBuilder As New System.Text.StringBuilder()
                        Dim b As Byte
                        ' Chr maps bytes 0–127 to the same ASCII characters. Bytes 128–255 are
                        ' converted through the current code page, so those characters depend
                        ' on the machine's settings.
                        For Each b In byteArray
                            rawBuilder.Append(Chr(b))
                        Next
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
                Try
                    ' UnicodeEncoding defaults to little-endian. GetBytes adds no byte-order
                    ' mark.
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    ' The error is shown first and then rethrown as an ApplicationException
                    ' that keeps only the message and stack trace text.
                    MsgBox("Error in StringToByteArray.  " &
                           "Class>PERPAY" &
                           " and structure>M_ABT_LV_GROUP" &
                           ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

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
