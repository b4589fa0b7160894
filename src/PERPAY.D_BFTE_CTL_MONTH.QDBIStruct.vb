' Defines the fixed-width character layout of one record used inside PERPAY.D_BFTE_CTL_MONTH, with
' 1903 characters in all. The record has a 19-character header, then six groups of thirty-one
' ten-character slots, then three eight-character trailing fields. Every field is a Char array
' whose width comes from its MarshalAs ByValArray SizeConst, and that width takes effect only when
' the structure is marshaled to or from unmanaged memory. QDBIStruct is Private, so only code
' inside D_BFTE_CTL_MONTH can name it. Option Strict Off allows implicit narrowing conversions in
' this file, while Option Explicit On still requires every variable to be declared.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY

    Partial Public Structure D_BFTE_CTL_MONTH
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' First header field: three characters at offset 0. The SizeConst constrains only
            ''' interop marshaling. Managed code can assign an array of any length here or leave it
            ''' Nothing, which is what every array field holds in a freshly declared QDBIStruct.
            ''' Nothing in this structure pads, trims or checks the arrays, so the code that fills
            ''' the record is responsible for giving each field its declared width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
                Friend BfcmDiNo() As Char
            ''' <summary>
            ''' Four characters at offsets 3 through 6, directly after the three-character field
            ''' with no separator. Widening or narrowing any field in the record moves every later
            ''' offset by the same amount. For example, making this field five wide would push the
            ''' first ten-character slot from offset 19 to 20.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                Friend BfcmYrNo() As Char
            ''' <summary>
            ''' Eight characters at offsets 7 through 14, the widest field in the header.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                Friend BfcmIdNo() As Char
            ''' <summary>
            ''' Two characters at offsets 15 and 16.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                Friend BfcmMonth() As Char
            ''' <summary>
            ''' Two characters at offsets 17 and 18, closing the header at 3 + 4 + 8 + 2 + 2 = 19
            ''' characters. All six slot groups below are placed relative to this 19-character
            ''' start.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                Friend BfcmDays() As Char
            ''' <summary>
            ''' First slot of the first of six groups. Each group has thirty-one fields numbered 1
            ''' to 31, and every field is ten characters wide, so each group spans 310 characters.
            ''' Slot n of group g (counting groups 0 to 5 in declaration order) starts at 19 + 310g
            ''' + 10(n − 1). For this field g = 0 and n = 1, giving offset 19. Offsets here count
            ''' characters; they equal byte offsets only when the marshaler uses a one-byte
            ''' character set, and with two-byte characters each one doubles.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_1() As Char
            ''' <summary>
            ''' Second slot of the first group, at 19 + 10 = 29 through 38. Consecutive numbered
            ''' slots within a group are always exactly ten characters apart.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_15() As Char
            ''' <summary>
            ''' Each field holds a reference to an array, not the characters themselves. Assigning a
            ''' QDBIStruct to another variable therefore copies those references, and writing into
            ''' an element through one copy is visible through the other. Assigning a new array to a
            ''' field in one copy leaves the other copy untouched.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_30() As Char
            ''' <summary>
            ''' Last slot of the first group, at 19 + 10 × 30 = 319 through 328. The first group
            ''' therefore occupies offsets 19 through 328, and the next group begins at 329.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteBudget_31() As Char
            ''' <summary>
            ''' First slot of the second group (g = 1), at 19 + 310 = 329. Slot n of this group lies
            ''' exactly 310 characters after slot n of the group above. For example, the seventh
            ''' slot above starts at 79, and the seventh slot here starts at 389.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_30() As Char
            ''' <summary>
            ''' Last slot of the second group, at 329 + 300 = 629 through 638.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePos_31() As Char
            ''' <summary>
            ''' First slot of the third group (g = 2), at 19 + 620 = 639. This group runs through
            ''' offset 948.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_30() As Char
            ''' <summary>
            ''' Last slot of the third group, at 639 + 300 = 939 through 948.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosAdj_31() As Char
            ''' <summary>
            ''' First slot of the fourth group (g = 3), at 19 + 930 = 949. As a worked case, the
            ''' fifth slot of this group sits at 949 + 40 = 989 through 998.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_15() As Char
            ''' <summary>
            ''' Sixteenth slot of the fourth group, at 949 + 150 = 1099 through 1108. This is the
            ''' midpoint position within the group: fifteen slots come before it and fifteen after.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_30() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBftePosRel_31() As Char
            ''' <summary>
            ''' First slot of the fifth group (g = 4), at 19 + 1240 = 1259. This group runs through
            ''' offset 1568.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_30() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssign_31() As Char
            ''' <summary>
            ''' First slot of the sixth and last group (g = 5), at 19 + 1550 = 1569.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_30() As Char
            ''' <summary>
            ''' Last slot of the sixth group, at 1569 + 300 = 1869 through 1878. The six groups
            ''' together cover 6 × 310 = 1860 characters, from offset 19 through 1878.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                Friend BfcmBfteAssignAdj_31() As Char
            ''' <summary>
            ''' First trailing field: eight characters at offsets 1879 through 1886, immediately
            ''' after the last ten-character slot.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                Friend BfcmAuditId() As Char
            ''' <summary>
            ''' Eight characters at offsets 1887 through 1894.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                Friend BfcmAuditDate() As Char
            ''' <summary>
            ''' Final field: eight characters at offsets 1895 through 1902. This brings the record
            ''' to 19 + 1860 + 24 = 1903 characters. A field added after this one lengthens the
            ''' record without moving any existing offset, but a field inserted anywhere earlier
            ''' shifts everything behind it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                Friend BfcmAuditTime() As Char
        End Structure

    End Structure

End Class
