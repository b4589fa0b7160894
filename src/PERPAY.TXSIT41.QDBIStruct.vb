' Defines the fixed-width character record nested in TXSIT41 and turns it into a string. Each
' field is a Char array whose marshaled width is set by its sizeconst, and Sequential layout
' places the fields end to end in declaration order. The fields are seven single header fields
' followed by five groups of thirty numbered fields. AsString gets the record's byte size from
' Marshal.SizeOf, writes the structure into a temporary unmanaged block, copies that block into a
' byte array, frees the block and passes the bytes to ByteArrayToString. Field order and each
' sizeconst together fix every byte offset, so any change moves every field after it.
Option Strict Off
Imports System
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure TXSIT41 : Implements IMasterfileRetriever

#Region "Internal Structure"
        <StructLayout(LayoutKind.Sequential)>
        Partial Private Structure QDBIStruct

    ''' <summary>
    ''' First field, at offset 0. No CharSet is given on StructLayout, so the default ANSI set
    ''' applies and each Char is marshaled as one byte. Offsets in these comments count bytes on
    ''' that basis, which makes the whole record 1004 bytes.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41EffDate() As Char            'Private as of Date-Input

    ''' <summary>
    ''' Occupies bytes 8 to 15, directly after the 8-character field before it.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41AuditDate() As Char

    ''' <summary>
    ''' Occupies bytes 16 to 23. The header up to this point is three 8-character fields.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41AuditId() As Char

    ''' <summary>
    ''' This 30-character field is the widest in the record, covering bytes 24 to 53. Changing its
    ''' sizeconst shifts every later offset, including all five repeating groups.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
    Friend Txsit41Comment() As Char

    ''' <summary>
    ''' Occupies bytes 54 to 57, four characters wide.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41SupRate() As Char            'Input-Private Rate Increase Opt Mand

    ''' <summary>
    ''' Occupies bytes 58 to 65.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41Whallow() As Char            'Input

    ''' <summary>
    ''' Last header field, at bytes 66 to 73. The header totals 8+8+8+30+4+8+8 = 74 bytes, so the
    ''' first repeating group starts at offset 74.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41FedDedMax() As Char          'Input

    ''' <summary>
    ''' Start of the first group of thirty one-character fields, which fill bytes 74 to 103. The
    ''' groups are laid out one after another and are not interleaved by suffix. All thirty MStat
    ''' fields therefore come before Over_1, and field _n of a group sits at the group start plus
    ''' (n-1) times the field width.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_1() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_2() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_3() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_4() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_5() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_6() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_7() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_8() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_9() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_10() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_11() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_12() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_13() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_14() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_15() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_16() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_17() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_18() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_19() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_20() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_21() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_22() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_23() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_24() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_25() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_26() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_27() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_28() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_29() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
    Friend Txsit41MStat_30() As Char

    ''' <summary>
    ''' Start of the group of thirty 9-character fields. It begins at 74 + 30 = 104 and spans 270
    ''' bytes, so Over_30 starts at 104 + 29*9 = 365 and the group ends at byte 373.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_1() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_2() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_3() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_4() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_5() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_6() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_7() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_8() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_9() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_10() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_11() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_12() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_13() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_14() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_15() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_16() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_17() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_18() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_19() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_20() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_21() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_22() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_23() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_24() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_25() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_26() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_27() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_28() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_29() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41Over_30() As Char

    ''' <summary>
    ''' Second group of thirty 9-character fields, beginning at 104 + 270 = 374. Its last field
    ''' starts at 374 + 29*9 = 635, and the group ends at byte 643.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_1() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_2() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_3() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_4() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_5() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_6() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_7() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_8() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_9() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_10() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_11() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_12() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_13() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_14() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_15() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_16() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_17() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_18() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_19() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_20() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_21() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_22() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_23() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_24() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_25() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_26() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_27() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_28() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_29() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
    Friend Txsit41NotOver_30() As Char

    ''' <summary>
    ''' Group of thirty 8-character fields starting at 374 + 270 = 644. It takes 240 bytes, so
    ''' TaxBase_30 starts at 644 + 29*8 = 876.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_1() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_2() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_3() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_4() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_5() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_6() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_7() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_8() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_9() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_10() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_11() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_12() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_13() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_14() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_15() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_16() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_17() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_18() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_19() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_20() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_21() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_22() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_23() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_24() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_25() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_26() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_27() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_28() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_29() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
    Friend Txsit41TaxBase_30() As Char

    ''' <summary>
    ''' Last group, thirty 4-character fields starting at 644 + 240 = 884. TaxPct_30 starts at 884 +
    ''' 29*4 = 1000.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_1() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_2() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_3() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_4() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_5() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_6() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_7() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_8() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_9() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_10() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_11() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_12() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_13() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_14() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_15() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_16() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_17() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_18() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_19() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_20() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_21() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_22() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_23() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_24() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_25() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_26() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_27() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_28() As Char

    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_29() As Char

    ''' <summary>
    ''' Final field of the record, covering bytes 1000 to 1003. Anything added after it grows the
    ''' size that AsString reads from Marshal.SizeOf.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
    Friend Txsit41TaxPct_30() As Char

    ''' <summary>
    ''' Produces the string form of the whole record by marshaling its fixed layout to bytes and
    ''' converting them. The result covers every field in declaration order at the widths their
    ''' sizeconst values give.
    ''' </summary>
    Friend Function AsString() As String
            Try
                ' The size is read from the marshaled layout rather than hard-coded, so the buffer
                ' always matches the current field list. With the fields above this is 1004.
                Dim lBuff As Integer = Marshal.SizeOf(Me)
                ' VB array bounds are inclusive, so declaring the upper bound as size minus one
                ' gives exactly lBuff elements. For example, an upper bound of 1003 yields 1004
                ' bytes, matching the count that Marshal.Copy reads.
                Dim arrBuff(Marshal.SizeOf(Me) - 1) As Byte
                ' Allocates an unmanaged block of the same size as the target for StructureToPtr.
                ' The block is owned here and must be released by the Finally below.
                Dim ptrBuff As IntPtr = Marshal.AllocHGlobal(lBuff)

                Try
                    ' Writes each Char array into the block at its sequential offset, using the
                    ' widths declared by the MarshalAs attributes. This copies the fields into the
                    ' block, so the byte array below is independent of the structure once the call
                    ' returns.
                    Marshal.StructureToPtr(Me, ptrBuff, True)
                    ' Copies all lBuff bytes out of unmanaged memory into the managed array. This
                    ' must happen before the block is freed.
                    Marshal.Copy(ptrBuff, arrBuff, 0, lBuff)
                Finally
                    ' Runs whether the marshal or the copy succeeds or throws, so the unmanaged
                    ' block is released on every path through the inner Try. The error still
                    ' reaches the outer Catch.
                    Marshal.FreeHGlobal(ptrBuff)
                End Try

                ' Assigning to the function name sets the return value. The conversion of the raw
                ' bytes to text is done entirely by ByteArrayToString.
                AsString = ByteArrayToString(arrBuff)
            Catch ex As Exception
                ' Any failure, whether in sizing, allocating, marshaling or converting, is first
                ' shown to the user in a message box. Execution waits here until the box is
                ' dismissed and only then moves on to the throw.
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' Re-raises the failure as an ApplicationException whose message carries the
                ' original message and stack trace. The original exception object is not attached
                ' as an inner exception, so callers see only this type and text.
                Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        End Structure

#End Region

    End Structure

End Class
