' Declares QDBIStruct, a private record layout nested in TXCASTRH whose fields are all fixed-width
' character arrays that the interop marshaler maps to and from one contiguous block of unmanaged
' memory. The Imports line brings MarshalAs and UnmanagedType into scope for the attribute on
' every field. The layout has five header fields, then two groups of twelve eight-character
' entries, then sixteen groups of twelve six-character entries, for 1412 characters in all. Unless
' a StructLayout attribute says otherwise, Visual Basic lays a structure out sequentially, so the
' order of declaration is the order of the fields in the record. Because QDBIStruct is Private,
' only code inside TXCASTRH can read or fill it.
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

#Region " Structure TXCASTRH "
    Partial Public Structure TXCASTRH
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' First field of the layout, at character offset 0. Every field here pairs ByValArray
            ''' with SizeConst. That tells the marshaler to treat the array as an inline block of
            ''' exactly that many elements, not as a pointer to a separate array. As a result the
            ''' record has no headers, terminators or separators, and a field's position depends
            ''' only on the widths of the fields before it. When the marshaler builds this structure
            ''' from unmanaged memory, it allocates each array at its SizeConst length.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhEffDate As Char()
            ''' <summary>
            ''' Offset 8, eight characters. The array holds whatever characters sit at those eight
            ''' positions in the source block, including any padding, and nothing in this structure
            ''' trims or converts them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhAuditDate As Char()
            ''' <summary>
            ''' Offset 16, eight characters. This is the last of the three leading eight-character
            ''' fields, so the header so far is 8 + 8 + 8 = 24 characters wide.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhAuditId As Char()
            ''' <summary>
            ''' Offset 24 and, at thirty characters, the widest field in the layout; it ends at
            ''' offset 54. Changing SizeConst here shifts every later field, including all 216
            ''' numbered entries that follow.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend TxcastrhDesc As Char()
            ''' <summary>
            ''' Offset 54, fourteen characters, closing the header at offset 68 (8 + 8 + 8 + 30 +
            ''' 14). It sits between the header and the numbered groups, so resizing it moves every
            ''' numbered entry by the same amount.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> _
            Friend TxcastrhRfu As Char()
            ''' <summary>
            ''' Start of the first numbered group, at offset 68. Each group has twelve members
            ''' suffixed 1 to 12, declared in ascending order. Member n of an eight-character group
            ''' therefore starts at the group's base plus 8 × (n − 1). For example, ServBeg_5 starts
            ''' at 68 + 32 = 100.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServBeg_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServBeg_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServBeg_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServBeg_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServBeg_5 As Char()
            ''' <summary>
            ''' ServBeg_6 starts at 68 + 8 × 5 = 108. Reordering members within a group changes
            ''' which characters each name receives, even though the group's total width stays 96.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServBeg_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServBeg_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServBeg_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServBeg_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServBeg_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServBeg_11 As Char()
            ''' <summary>
            ''' ServBeg_12 starts at 68 + 88 = 156 and ends the group at 164. The twelve entries are
            ''' separate named fields rather than a jagged array, which keeps each one inline under
            ''' ByValArray. Code that picks an entry by number has to map that number to the field
            ''' name itself.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServBeg_12 As Char()
            ''' <summary>
            ''' The ServEnd group begins at offset 164, right after ServBeg_12, with the same
            ''' eight-character width and the same ascending suffix order. Its entries correspond to
            ''' the ServBeg entries only through matching suffixes; the layout itself links nothing.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServEnd_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServEnd_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServEnd_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServEnd_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServEnd_5 As Char()
            ''' <summary>
            ''' ServEnd_6 starts at 164 + 40 = 204, exactly 96 characters after ServBeg_6 at 108,
            ''' which is the width of one eight-character group.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServEnd_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServEnd_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServEnd_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServEnd_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServEnd_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServEnd_11 As Char()
            ''' <summary>
            ''' ServEnd_12 sits at offset 164 + 88 = 252 and ends at 260, where the six-character
            ''' groups begin. Together the two eight-character groups take 2 × 12 × 8 = 192
            ''' characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxcastrhServEnd_12 As Char()
            ''' <summary>
            ''' First six-character group, based at offset 260. From here on, every group spans 12 ×
            ''' 6 = 72 characters. Counting EeRate as g = 0, group g starts at 260 + 72 × g, and its
            ''' member n starts at that base plus 6 × (n − 1). So EeRate_3 starts at 260 + 12 = 272.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEeRate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEeRate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEeRate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEeRate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEeRate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEeRate_6 As Char()
            ''' <summary>
            ''' EeRate_7 starts at 260 + 36 = 296. Widening any single entry here would shift the
            ''' remaining members of this group and every later group.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEeRate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEeRate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEeRate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEeRate_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEeRate_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEeRate_12 As Char()
            ''' <summary>
            ''' ErRate group, g = 1, based at 260 + 72 = 332; ErRate_12 starts at 332 + 66 = 398.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhErRate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhErRate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhErRate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhErRate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhErRate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhErRate_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhErRate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhErRate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhErRate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhErRate_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhErRate_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhErRate_12 As Char()
            ''' <summary>
            ''' RwErRate group, g = 2, based at 404. Like the groups around it, its six characters
            ''' are kept exactly as they appear in the source block; this structure applies no
            ''' numeric parsing, sign handling or decimal-point handling to them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRwErRate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRwErRate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRwErRate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRwErRate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRwErRate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRwErRate_6 As Char()
            ''' <summary>
            ''' RwErRate_7 starts at 404 + 36 = 440.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRwErRate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRwErRate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRwErRate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRwErRate_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRwErRate_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRwErRate_12 As Char()
            ''' <summary>
            ''' EoErRate group, g = 3, based at 476 and ending at 548.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEoErRate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEoErRate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEoErRate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEoErRate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEoErRate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEoErRate_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEoErRate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEoErRate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEoErRate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEoErRate_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEoErRate_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhEoErRate_12 As Char()
            ''' <summary>
            ''' DbsEeRate group, g = 4, based at 548; DbsEeRate_7 starts at 548 + 36 = 584.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsEeRate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsEeRate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsEeRate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsEeRate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsEeRate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsEeRate_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsEeRate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsEeRate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsEeRate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsEeRate_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsEeRate_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsEeRate_12 As Char()
            ''' <summary>
            ''' DbsErRate group, g = 5, based at 620. It is the last of the six groups without the
            ''' New prefix, which together cover offsets 260 to 691.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsErRate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsErRate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsErRate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsErRate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsErRate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsErRate_6 As Char()
            ''' <summary>
            ''' DbsErRate_7 starts at 620 + 36 = 656.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsErRate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsErRate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsErRate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsErRate_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsErRate_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhDbsErRate_12 As Char()
            ''' <summary>
            ''' NewEeRate group, g = 6, based at 692. The six New groups repeat the names and widths
            ''' of the six groups before them, in the same order. So the New counterpart of any
            ''' entry lies exactly 6 × 72 = 432 characters after it; EeRate_1 at 260 pairs with
            ''' NewEeRate_1 at 692.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEeRate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEeRate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEeRate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEeRate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEeRate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEeRate_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEeRate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEeRate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEeRate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEeRate_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEeRate_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEeRate_12 As Char()
            ''' <summary>
            ''' NewErRate group, g = 7, based at 764, which is ErRate's base of 332 plus 432.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewErRate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewErRate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewErRate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewErRate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewErRate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewErRate_6 As Char()
            ''' <summary>
            ''' NewErRate_7 starts at 764 + 36 = 800, which is ErRate_7 at 368 plus 432. The same
            ''' fixed distance holds for every member of a paired group.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewErRate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewErRate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewErRate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewErRate_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewErRate_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewErRate_12 As Char()
            ''' <summary>
            ''' NewRwErRate group, g = 8, based at 836, which is RwErRate's base of 404 plus 432.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewRwErRate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewRwErRate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewRwErRate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewRwErRate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewRwErRate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewRwErRate_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewRwErRate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewRwErRate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewRwErRate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewRwErRate_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewRwErRate_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewRwErRate_12 As Char()
            ''' <summary>
            ''' NewEoErRate group, g = 9, based at 908; NewEoErRate_12 starts at 908 + 66 = 974.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEoErRate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEoErRate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEoErRate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEoErRate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEoErRate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEoErRate_6 As Char()
            ''' <summary>
            ''' NewEoErRate_7 starts at 908 + 36 = 944.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEoErRate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEoErRate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEoErRate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEoErRate_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEoErRate_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewEoErRate_12 As Char()
            ''' <summary>
            ''' NewDbsEeRate group, g = 10, based at 980, which is DbsEeRate's base of 548 plus 432.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsEeRate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsEeRate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsEeRate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsEeRate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsEeRate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsEeRate_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsEeRate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsEeRate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsEeRate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsEeRate_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsEeRate_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsEeRate_12 As Char()
            ''' <summary>
            ''' NewDbsErRate group, g = 11, based at 1052; it ends the New groups at 1124.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsErRate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsErRate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsErRate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsErRate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsErRate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsErRate_6 As Char()
            ''' <summary>
            ''' NewDbsErRate_7 starts at 1052 + 36 = 1088.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsErRate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsErRate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsErRate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsErRate_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsErRate_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhNewDbsErRate_12 As Char()
            ''' <summary>
            ''' RfuRate1 group, g = 12, based at 1124. The four RfuRate groups have the same
            ''' six-character width and twelve-entry shape as the rate groups before them, adding 4
            ''' × 72 = 288 characters to the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate1_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate1_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate1_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate1_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate1_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate1_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate1_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate1_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate1_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate1_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate1_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate1_12 As Char()
            ''' <summary>
            ''' RfuRate2 group, g = 13, based at 1196.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate2_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate2_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate2_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate2_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate2_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate2_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate2_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate2_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate2_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate2_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate2_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate2_12 As Char()
            ''' <summary>
            ''' RfuRate3 group, g = 14, based at 1268.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate3_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate3_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate3_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate3_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate3_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate3_6 As Char()
            ''' <summary>
            ''' RfuRate3_7 starts at 1268 + 36 = 1304.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate3_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate3_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate3_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate3_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate3_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate3_12 As Char()
            ''' <summary>
            ''' RfuRate4 group, g = 15, based at 1340; RfuRate4_1 through RfuRate4_12 occupy offsets
            ''' 1340 to 1411.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate4_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate4_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate4_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate4_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate4_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate4_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate4_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate4_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate4_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate4_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate4_11 As Char()
            ''' <summary>
            ''' Last field, starting at 1340 + 66 = 1406 and ending the record at 1412 characters. A
            ''' field added after this one lengthens the record without moving anything before it,
            ''' while a field inserted earlier shifts every later offset. The marshaled size in
            ''' bytes also depends on the character set in effect: one byte per character under
            ''' Ansi, two under Unicode.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxcastrhRfuRate4_12 As Char()
        End Structure

    End Structure

#End Region

End Class
