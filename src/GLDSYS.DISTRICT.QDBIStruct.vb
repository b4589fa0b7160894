Partial Public Class GLDSYS

    Partial Public Structure DISTRICT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            '***************************************************
            ' DETAIL_SECTION of DISTRICT file
            '***************************************************
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend No() As [Char]
            ''' <summary>
            ''' Every field in this structure is a ByValArray of Char with a fixed SizeConst.
            ''' The marshaler therefore lays the record out as a run of fixed-width slots in
            ''' declaration order, with no separators between them. The offsets in these
            ''' comments count characters from the start of No, which takes positions 0 to 2, so
            ''' YrNo begins at position 3. Inserting, removing, reordering or resizing any field
            ''' shifts every later position and misreads the rest of the record. When the
            ''' structure is marshaled out, each array must hold at least its SizeConst
            ''' elements, or Marshal.StructureToPtr throws.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As [Char]
            ''' <summary>
            ''' Name occupies positions 7 to 36. This is a ByValArray rather than a ByValTStr,
            ''' so all 30 characters are copied as they stand, with no terminator. Any padding
            ''' in the record stays in the array, and trimming it is left to whoever builds a
            ''' string from it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As [Char]

            ' [AV 2519] Eliminate the Flags() field in GLDSYS..DISTRICT.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Status1() As [Char]
            ''' <summary>
            ''' Status1, Status2 and Status3 are three separate 2-character fields at positions
            ''' 37, 39 and 41, not one 6-character array. Each must keep its width of 2 for
            ''' CollapseLevel to stay at position 43.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Status2() As [Char]
            ''' <summary>
            ''' Status3 occupies positions 41 and 42, the last two characters before CollapseLevel.
            ''' Removing any one of the three status fields would pull CollapseLevel back from 43 to
            ''' 41 and shift every later field, AuditId included, by two positions.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Status3() As [Char]
            ''' <summary>
            ''' CollapseLevel and NoCollapseOption are single characters at positions 43 and 44.
            ''' A one-element ByValArray still marshals as one slot, so reading either field
            ''' gives an array of length 1 rather than a Char.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend CollapseLevel() As [Char]
            ''' <summary>
            ''' NoCollapseOption sits at position 44 and GlDiNo starts at 45. After
            ''' Marshal.PtrToStructure this field is a new one-element array, so its only character
            ''' is NoCollapseOption(0), and index 1 throws IndexOutOfRangeException.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend NoCollapseOption() As [Char]

            ''' <summary>
            ''' GlDiNo has the same 3-character width as No and sits at positions 45 to 47.
            ''' ActbalFlag follows it at 48.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend GlDiNo() As [Char]
            ''' <summary>
            ''' ActbalFlag takes two characters, positions 48 and 49, so OveridePwd begins at 50. It
            ''' is two wide, unlike the one-character CollapseLevel and NoCollapseOption, and
            ''' narrowing it to 1 would move OveridePwd to 49.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ActbalFlag() As [Char]
            ''' <summary>
            ''' OveridePwd takes eight characters at positions 50 to 57, and MappingBeg_1 starts
            ''' right after it at 58.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend OveridePwd() As [Char]
            ''' <summary>
            ''' The mapping block is stored attribute by attribute. All sixteen 2-character
            ''' MappingBeg fields come first, at positions 58 to 89, and then all sixteen
            ''' MappingLen fields follow. MappingBeg_n therefore starts at 58 + 2 × (n − 1); for
            ''' example, MappingBeg_10 starts at 76. The values are characters, so any number
            ''' they carry has to be parsed by the caller.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_1() As [Char]
            ''' <summary>
            ''' MappingBeg_2 covers 60 and 61, since 58 + 2 × (2 − 1) = 60. The slot number in a
            ''' name counts from 1, so the number of steps is one less than it. Using n in place of
            ''' n − 1 lands two positions too far, on the next slot.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_2() As [Char]
            ''' <summary>
            ''' MappingBeg_3 covers 62 and 63.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_3() As [Char]
            ''' <summary>
            ''' MappingBeg_4 covers 64 and 65.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_4() As [Char]
            ''' <summary>
            ''' MappingBeg_5 covers 66 and 67. MappingLen_5 has the same slot number and starts 32
            ''' positions later, at 98.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_5() As [Char]
            ''' <summary>
            ''' MappingBeg_6 covers 68 and 69.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_6() As [Char]
            ''' <summary>
            ''' MappingBeg_7 covers 70 and 71.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_7() As [Char]
            ''' <summary>
            ''' MappingBeg_8 covers 72 and 73, halfway through the group: eight slots of two
            ''' characters fill positions 58 to 73.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_8() As [Char]
            ''' <summary>
            ''' MappingBeg_9 covers 74 and 75.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_9() As [Char]
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_10() As [Char]
            ''' <summary>
            ''' MappingBeg_11 covers 78 and 79.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_11() As [Char]
            ''' <summary>
            ''' MappingBeg_12 covers 80 and 81.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_12() As [Char]
            ''' <summary>
            ''' MappingBeg_13 covers 82 and 83.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_13() As [Char]
            ''' <summary>
            ''' MappingBeg_14 covers 84 and 85.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_14() As [Char]
            ''' <summary>
            ''' MappingBeg_15 covers 86 and 87.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_15() As [Char]
            ''' <summary>
            ''' MappingBeg_16 covers 88 and 89 and closes the group. Each slot is its own field
            ''' rather than an array element, so code that needs slot n of this group must name the
            ''' field, such as MappingBeg_16, instead of indexing.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingBeg_16() As [Char]
            ''' <summary>
            ''' MappingLen_n starts at 90 + 2 × (n − 1), which puts MappingLen_1 32 positions
            ''' after MappingBeg_1. MappingLen_16 ends at position 121. Adding a seventeenth
            ''' slot to either group would move everything from AcctTitle onward.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_1() As [Char]
            ''' <summary>
            ''' MappingLen_2 covers 92 and 93. It has the same slot number as MappingBeg_2 at 60,
            ''' which lies 32 positions earlier.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_2() As [Char]
            ''' <summary>
            ''' MappingLen_3 covers 94 and 95.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_3() As [Char]
            ''' <summary>
            ''' MappingLen_4 covers 96 and 97.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_4() As [Char]
            ''' <summary>
            ''' MappingLen_5 covers 98 and 99.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_5() As [Char]
            ''' <summary>
            ''' MappingLen_6 covers 100 and 101.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_6() As [Char]
            ''' <summary>
            ''' MappingLen_7 covers 102 and 103. Each length slot is two characters wide, the same
            ''' as its MappingBeg partner. Widening only one of the two groups would change the
            ''' 32-position distance between partners.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_7() As [Char]
            ''' <summary>
            ''' MappingLen_8 covers 104 and 105.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_8() As [Char]
            ''' <summary>
            ''' MappingLen_9 covers 106 and 107.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_9() As [Char]
            ''' <summary>
            ''' MappingLen_10 covers 108 and 109.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_10() As [Char]
            ''' <summary>
            ''' MappingLen_11 covers 110 and 111.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_11() As [Char]
            ''' <summary>
            ''' MappingLen_12 covers 112 and 113.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_12() As [Char]
            ''' <summary>
            ''' MappingLen_13 covers 114 and 115.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_13() As [Char]
            ''' <summary>
            ''' MappingLen_14 covers 116 and 117.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_14() As [Char]
            ''' <summary>
            ''' MappingLen_15 covers 118 and 119.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_15() As [Char]
            ''' <summary>
            ''' MappingLen_16 is the last field above the APPLICATION_SECTION banner. The part from
            ''' No through here is 122 characters: 3 + 4 + 30 + 6 + 2 + 3 + 2 + 8 + 32 + 32 = 122,
            ''' which is why AcctTitle starts at 122.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MappingLen_16() As [Char]
            '******************************************
            ' APPLICATION_SECTION of DISTRICT file
            '  SAM Application Specific Structure Ver 1.1
            '  This is the APPLICATION section of the Blockfile from
            '     defines and record offset defines are in APP_DBS.INC
            '******************************************
            ' ACCOUNTING Sub-SCHEMA
            '****** APP_SEC.Inc - GL_DISTRICT FILE *****************
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=64)> Friend AcctTitle() As [Char]
            ''' <summary>
            ''' AcctTitle, above, fills positions 122 to 185. AcctPreset takes 186 to 249 and
            ''' AcctPresetReq takes 250 to 313. Each of these is a full 64-character array
            ''' whether or not it is filled.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=64)> Friend AcctPreset() As [Char]
            ''' <summary>
            ''' The three 64-character fields together take 192 positions, from 122 to 313. A caller
            ''' storing a shorter value in AcctPresetReq must still fill all 64 elements, padding
            ''' the rest itself, before the structure is marshaled out.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=64)> Friend AcctPresetReq() As [Char]
            ''' <summary>
            ''' From FundLoc through AcNoFields there are sixteen 4-character fields back to
            ''' back, covering positions 314 to 377. FundLoc is at 314, SubfundLoc at 318, and
            ''' so on in steps of 4. For example, FyNo is the thirteenth of these fields and
            ''' starts at 314 + 4 × 12 = 362.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend FundLoc() As [Char]
            ''' <summary>
            ''' SubfundLoc covers 318 to 321, since 314 + 4 × 1 = 318. The marshaler copies each
            ''' slot exactly and adds no separators, so a shorter value must be padded by the caller
            ''' to four characters.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend SubfundLoc() As [Char]
            ''' <summary>
            ''' Resource covers 322 to 325.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Resource() As [Char]
            ''' <summary>
            ''' ProjectYear covers 326 to 329. Every field here is an array, which is a reference
            ''' type, so assigning a QDBIStruct to another variable copies the references. Both
            ''' copies then share the same arrays, and a change to an element through one is visible
            ''' through the other.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ProjectYear() As [Char]
            ''' <summary>
            ''' Program covers 330 to 333, since 314 + 4 × 4 = 330.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Program() As [Char]
            ''' <summary>
            ''' Subprogram covers 334 to 337.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Subprogram() As [Char]
            ''' <summary>
            ''' The brackets in [Function1] are Visual Basic's escaped-name syntax and do not change
            ''' the name, which is Function1. It covers 338 to 341, since 314 + 4 × 6 = 338.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend [Function1]() As [Char]
            ''' <summary>
            ''' ObjectLoc covers 342 to 345.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ObjectLoc() As [Char]
            ''' <summary>
            ''' SubobjectLoc covers 346 to 349.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend SubobjectLoc() As [Char]
            ''' <summary>
            ''' School covers 350 to 353.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend School() As [Char]
            ''' <summary>
            ''' LocalLoc covers 354 to 357, the eleventh field of the run, since 314 + 4 × 10 = 354.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LocalLoc() As [Char]
            ''' <summary>
            ''' UserLoc covers 358 to 361, so FyNo follows immediately.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend UserLoc() As [Char]
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend FyNo() As [Char]
            ''' <summary>
            ''' AcctclassLen covers 366 to 369. It holds four characters, not a number, and a
            ''' conversion such as Integer.Parse(New String(AcctclassLen)) throws FormatException
            ''' when those characters are not a valid integer.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcctclassLen() As [Char]
            ''' <summary>
            ''' PseudocodeLen covers 370 to 373. It is the fifteenth field of the run, which leaves
            ''' AcNoFields as the sixteenth, at 374.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PseudocodeLen() As [Char]
            ''' <summary>
            ''' AcNoFields is a single value at positions 374 to 377. Every Ac group below has
            ''' exactly sixteen slots no matter what this field holds. Slots beyond any count it
            ''' gives still take their full width in the record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcNoFields() As [Char]
            ''' <summary>
            ''' The segment definitions follow the same attribute-by-attribute order as the
            ''' mapping block: sixteen AcFieldId slots, then sixteen AcFieldDelim slots, and so
            ''' on through AcFieldBalsheet. Slot n of each group sits at a fixed distance from
            ''' slot n of the other groups. AcFieldId_n starts at 378 + 4 × (n − 1), so
            ''' AcFieldId_16 ends at 441.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_1() As [Char]
            ''' <summary>
            ''' AcFieldId_2 covers 382 to 385. Slots of a 4-character group step by 4, so Id slot 2
            ''' is four positions after slot 1, while Delim slot 2 is only one position after its
            ''' slot 1.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_2() As [Char]
            ''' <summary>
            ''' AcFieldId_3 covers 386 to 389.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_3() As [Char]
            ''' <summary>
            ''' AcFieldId_4 covers 390 to 393.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_4() As [Char]
            ''' <summary>
            ''' AcFieldId_5 covers 394 to 397.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_5() As [Char]
            ''' <summary>
            ''' AcFieldId_6 covers 398 to 401.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_6() As [Char]
            ''' <summary>
            ''' AcFieldId_7 covers 402 to 405.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_7() As [Char]
            ''' <summary>
            ''' AcFieldId_8 covers 406 to 409. Slot 8 of the other groups starts at these positions:
            ''' AcFieldDelim_8 at 449, AcFieldLink_8 at 486, AcFieldSig_8 at 529, AcFieldType_8 at
            ''' 545, AcCountyControl_8 at 561, AcFyControl_8 at 577, AcFieldStart_8 at 614,
            ''' AcFieldLen_8 at 678 and AcFieldBalsheet_8 at 721.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_8() As [Char]
            ''' <summary>
            ''' AcFieldId_9 covers 410 to 413.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_9() As [Char]
            ''' <summary>
            ''' AcFieldId_10 covers 414 to 417.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_10() As [Char]
            ''' <summary>
            ''' AcFieldId_11 covers 418 to 421.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_11() As [Char]
            ''' <summary>
            ''' AcFieldId_12 covers 422 to 425.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_12() As [Char]
            ''' <summary>
            ''' AcFieldId_13 covers 426 to 429.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_13() As [Char]
            ''' <summary>
            ''' AcFieldId_14 covers 430 to 433.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_14() As [Char]
            ''' <summary>
            ''' AcFieldId_15 covers 434 to 437.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_15() As [Char]
            ''' <summary>
            ''' AcFieldId_16 covers 438 to 441 and closes the group. Its sixteen slots take 16 × 4 =
            ''' 64 positions, counted from 378.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldId_16() As [Char]
            ''' <summary>
            ''' AcFieldDelim_n is one character at position 442 + (n − 1), and the group covers
            ''' 442 to 457.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_1() As [Char]
            ''' <summary>
            ''' AcFieldDelim_2 is at 443. Each slot here holds exactly one character, so a longer
            ''' value cannot be stored without widening every slot and shifting everything after the
            ''' group.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_2() As [Char]
            ''' <summary>
            ''' AcFieldDelim_3 is at 444.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_3() As [Char]
            ''' <summary>
            ''' AcFieldDelim_4 is at 445.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_4() As [Char]
            ''' <summary>
            ''' AcFieldDelim_5 is at 446.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_5() As [Char]
            ''' <summary>
            ''' AcFieldDelim_6 is at 447.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_6() As [Char]
            ''' <summary>
            ''' AcFieldDelim_7 is at 448.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_7() As [Char]
            ''' <summary>
            ''' AcFieldDelim_8 is at 449.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_8() As [Char]
            ''' <summary>
            ''' AcFieldDelim_9 is at 450. Because it is read into a one-element array, a caller
            ''' compares AcFieldDelim_9(0) with a Char, not the whole array with a String.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_9() As [Char]
            ''' <summary>
            ''' AcFieldDelim_10 is at 451.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_10() As [Char]
            ''' <summary>
            ''' AcFieldDelim_11 is at 452.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_11() As [Char]
            ''' <summary>
            ''' AcFieldDelim_12 is at 453.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_12() As [Char]
            ''' <summary>
            ''' AcFieldDelim_13 is at 454.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_13() As [Char]
            ''' <summary>
            ''' AcFieldDelim_14 is at 455.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_14() As [Char]
            ''' <summary>
            ''' AcFieldDelim_15 is at 456.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_15() As [Char]
            ''' <summary>
            ''' AcFieldDelim_16 is at 457 and closes the group. The group is only 16 positions long,
            ''' so AcFieldLink_1 begins at 458.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldDelim_16() As [Char]
            ''' <summary>
            ''' AcFieldLink_n starts at 458 + 4 × (n − 1), and the group covers 458 to 521.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_1() As [Char]
            ''' <summary>
            ''' AcFieldLink_2 covers 462 to 465.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_2() As [Char]
            ''' <summary>
            ''' AcFieldLink_3 covers 466 to 469.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_3() As [Char]
            ''' <summary>
            ''' AcFieldLink_4 covers 470 to 473.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_4() As [Char]
            ''' <summary>
            ''' AcFieldLink_5 covers 474 to 477.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_5() As [Char]
            ''' <summary>
            ''' AcFieldLink_6 covers 478 to 481.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_6() As [Char]
            ''' <summary>
            ''' AcFieldLink_7 covers 482 to 485.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_7() As [Char]
            ''' <summary>
            ''' AcFieldLink_8 covers 486 to 489.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_8() As [Char]
            ''' <summary>
            ''' AcFieldLink_9 covers 490 to 493, since 458 + 4 × 8 = 490.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_9() As [Char]
            ''' <summary>
            ''' AcFieldLink_10 covers 494 to 497.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_10() As [Char]
            ''' <summary>
            ''' AcFieldLink_11 covers 498 to 501.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_11() As [Char]
            ''' <summary>
            ''' AcFieldLink_12 covers 502 to 505.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_12() As [Char]
            ''' <summary>
            ''' AcFieldLink_13 covers 506 to 509.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_13() As [Char]
            ''' <summary>
            ''' AcFieldLink_14 covers 510 to 513.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_14() As [Char]
            ''' <summary>
            ''' AcFieldLink_15 covers 514 to 517.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_15() As [Char]
            ''' <summary>
            ''' AcFieldLink_16 covers 518 to 521. Like the Id group, the Link group takes 64
            ''' positions, and the 16-position Delim group sits between them: 378 + 64 + 16 = 458.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLink_16() As [Char]
            ''' <summary>
            ''' AcFieldSig_n is one character at position 522 + (n − 1), and the group covers
            ''' 522 to 537.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_1() As [Char]
            ''' <summary>
            ''' AcFieldSig_2 is at 523.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_2() As [Char]
            ''' <summary>
            ''' AcFieldSig_3 is at 524.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_3() As [Char]
            ''' <summary>
            ''' AcFieldSig_4 is at 525.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_4() As [Char]
            ''' <summary>
            ''' AcFieldSig_5 is at 526.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_5() As [Char]
            ''' <summary>
            ''' AcFieldSig_6 is at 527.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_6() As [Char]
            ''' <summary>
            ''' AcFieldSig_7 is at 528.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_7() As [Char]
            ''' <summary>
            ''' AcFieldSig_8 is at 529.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_8() As [Char]
            ''' <summary>
            ''' AcFieldSig_9 is at 530.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_9() As [Char]
            ''' <summary>
            ''' AcFieldSig_10 is at 531.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_10() As [Char]
            ''' <summary>
            ''' AcFieldSig_11 is at 532.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_11() As [Char]
            ''' <summary>
            ''' AcFieldSig_12 is at 533.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_12() As [Char]
            ''' <summary>
            ''' AcFieldSig_13 is at 534.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_13() As [Char]
            ''' <summary>
            ''' AcFieldSig_14 is at 535.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_14() As [Char]
            ''' <summary>
            ''' AcFieldSig_15 is at 536.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_15() As [Char]
            ''' <summary>
            ''' AcFieldSig_16 is at 537. The four single-character groups Sig, Type, CountyControl
            ''' and FyControl sit back to back and fill 4 × 16 = 64 positions, from 522 to 585.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldSig_16() As [Char]
            ''' <summary>
            ''' AcFieldType_n is one character at position 538 + (n − 1), and the group covers
            ''' 538 to 553.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_1() As [Char]
            ''' <summary>
            ''' AcFieldType_2 is at 539.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_2() As [Char]
            ''' <summary>
            ''' AcFieldType_3 is at 540.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_3() As [Char]
            ''' <summary>
            ''' AcFieldType_4 is at 541.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_4() As [Char]
            ''' <summary>
            ''' AcFieldType_5 is at 542.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_5() As [Char]
            ''' <summary>
            ''' AcFieldType_6 is at 543.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_6() As [Char]
            ''' <summary>
            ''' AcFieldType_7 is at 544.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_7() As [Char]
            ''' <summary>
            ''' AcFieldType_8 is at 545.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_8() As [Char]
            ''' <summary>
            ''' AcFieldType_9 is at 546. Its single character is AcFieldType_9(0). What that
            ''' character means is up to the caller, since this structure only carries it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_9() As [Char]
            ''' <summary>
            ''' AcFieldType_10 is at 547.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_10() As [Char]
            ''' <summary>
            ''' AcFieldType_11 is at 548.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_11() As [Char]
            ''' <summary>
            ''' AcFieldType_12 is at 549.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_12() As [Char]
            ''' <summary>
            ''' AcFieldType_13 is at 550.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_13() As [Char]
            ''' <summary>
            ''' AcFieldType_14 is at 551.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_14() As [Char]
            ''' <summary>
            ''' AcFieldType_15 is at 552.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_15() As [Char]
            ''' <summary>
            ''' AcFieldType_16 is at 553, directly before AcCountyControl_1 at 554.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldType_16() As [Char]
            ''' <summary>
            ''' AcCountyControl_n is one character at position 554 + (n − 1), and the group
            ''' covers 554 to 569.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_1() As [Char]
            ''' <summary>
            ''' AcCountyControl_2 is at 555.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_2() As [Char]
            ''' <summary>
            ''' AcCountyControl_3 is at 556.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_3() As [Char]
            ''' <summary>
            ''' AcCountyControl_4 is at 557.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_4() As [Char]
            ''' <summary>
            ''' AcCountyControl_5 is at 558.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_5() As [Char]
            ''' <summary>
            ''' AcCountyControl_6 is at 559.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_6() As [Char]
            ''' <summary>
            ''' AcCountyControl_7 is at 560.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_7() As [Char]
            ''' <summary>
            ''' AcCountyControl_8 is at 561.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_8() As [Char]
            ''' <summary>
            ''' AcCountyControl_9 is at 562.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_9() As [Char]
            ''' <summary>
            ''' AcCountyControl_10 is at 563.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_10() As [Char]
            ''' <summary>
            ''' AcCountyControl_11 is at 564.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_11() As [Char]
            ''' <summary>
            ''' AcCountyControl_12 is at 565.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_12() As [Char]
            ''' <summary>
            ''' AcCountyControl_13 is at 566.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_13() As [Char]
            ''' <summary>
            ''' AcCountyControl_14 is at 567.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_14() As [Char]
            ''' <summary>
            ''' AcCountyControl_15 is at 568.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_15() As [Char]
            ''' <summary>
            ''' AcCountyControl_16 is at 569, directly before AcFyControl_1 at 570.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcCountyControl_16() As [Char]
            ''' <summary>
            ''' AcFyControl_n is one character at position 570 + (n − 1), and the group covers
            ''' 570 to 585.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_1() As [Char]
            ''' <summary>
            ''' AcFyControl_2 is at 571.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_2() As [Char]
            ''' <summary>
            ''' AcFyControl_3 is at 572.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_3() As [Char]
            ''' <summary>
            ''' AcFyControl_4 is at 573.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_4() As [Char]
            ''' <summary>
            ''' AcFyControl_5 is at 574.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_5() As [Char]
            ''' <summary>
            ''' AcFyControl_6 is at 575.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_6() As [Char]
            ''' <summary>
            ''' AcFyControl_7 is at 576.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_7() As [Char]
            ''' <summary>
            ''' AcFyControl_8 is at 577.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_8() As [Char]
            ''' <summary>
            ''' AcFyControl_9 is at 578.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_9() As [Char]
            ''' <summary>
            ''' AcFyControl_10 is at 579.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_10() As [Char]
            ''' <summary>
            ''' AcFyControl_11 is at 580.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_11() As [Char]
            ''' <summary>
            ''' AcFyControl_12 is at 581.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_12() As [Char]
            ''' <summary>
            ''' AcFyControl_13 is at 582.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_13() As [Char]
            ''' <summary>
            ''' AcFyControl_14 is at 583.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_14() As [Char]
            ''' <summary>
            ''' AcFyControl_15 is at 584.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_15() As [Char]
            ''' <summary>
            ''' AcFyControl_16 is at 585 and closes the single-character run. The next group,
            ''' AcFieldStart, goes back to 4-character slots from 586.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFyControl_16() As [Char]
            ''' <summary>
            ''' AcFieldStart_n starts at 586 + 4 × (n − 1), and the group covers 586 to 649.
            ''' Like AcFieldLen, these are characters. A caller that treats them as numbers must
            ''' parse them, and nothing in this structure rejects a value that does not parse.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_1() As [Char]
            ''' <summary>
            ''' AcFieldStart_2 covers 590 to 593.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_2() As [Char]
            ''' <summary>
            ''' AcFieldStart_3 covers 594 to 597.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_3() As [Char]
            ''' <summary>
            ''' AcFieldStart_4 covers 598 to 601.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_4() As [Char]
            ''' <summary>
            ''' AcFieldStart_5 covers 602 to 605.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_5() As [Char]
            ''' <summary>
            ''' AcFieldStart_6 covers 606 to 609.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_6() As [Char]
            ''' <summary>
            ''' AcFieldStart_7 covers 610 to 613.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_7() As [Char]
            ''' <summary>
            ''' AcFieldStart_8 covers 614 to 617.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_8() As [Char]
            ''' <summary>
            ''' AcFieldStart_9 covers 618 to 621, since 586 + 4 × 8 = 618. AcFieldLen_9, which has
            ''' the same slot number, starts 64 positions later at 682.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_9() As [Char]
            ''' <summary>
            ''' AcFieldStart_10 covers 622 to 625.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_10() As [Char]
            ''' <summary>
            ''' AcFieldStart_11 covers 626 to 629.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_11() As [Char]
            ''' <summary>
            ''' AcFieldStart_12 covers 630 to 633.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_12() As [Char]
            ''' <summary>
            ''' AcFieldStart_13 covers 634 to 637.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_13() As [Char]
            ''' <summary>
            ''' AcFieldStart_14 covers 638 to 641.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_14() As [Char]
            ''' <summary>
            ''' AcFieldStart_15 covers 642 to 645.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_15() As [Char]
            ''' <summary>
            ''' AcFieldStart_16 covers 646 to 649, so AcFieldLen_1 begins at 650.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldStart_16() As [Char]
            ''' <summary>
            ''' AcFieldLen_n starts at 650 + 4 × (n − 1), and the group covers 650 to 713. For
            ''' example, AcFieldLen_5 starts at 666.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_1() As [Char]
            ''' <summary>
            ''' AcFieldLen_2 covers 654 to 657, which is 64 positions after AcFieldStart_2 at 590.
            ''' The two groups have the same width, so that distance holds for every slot number.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_2() As [Char]
            ''' <summary>
            ''' AcFieldLen_3 covers 658 to 661.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_3() As [Char]
            ''' <summary>
            ''' AcFieldLen_4 covers 662 to 665.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_4() As [Char]
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_5() As [Char]
            ''' <summary>
            ''' AcFieldLen_6 covers 670 to 673.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_6() As [Char]
            ''' <summary>
            ''' AcFieldLen_7 covers 674 to 677.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_7() As [Char]
            ''' <summary>
            ''' AcFieldLen_8 covers 678 to 681.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_8() As [Char]
            ''' <summary>
            ''' AcFieldLen_9 covers 682 to 685.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_9() As [Char]
            ''' <summary>
            ''' AcFieldLen_10 covers 686 to 689.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_10() As [Char]
            ''' <summary>
            ''' AcFieldLen_11 covers 690 to 693.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_11() As [Char]
            ''' <summary>
            ''' AcFieldLen_12 covers 694 to 697.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_12() As [Char]
            ''' <summary>
            ''' AcFieldLen_13 covers 698 to 701.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_13() As [Char]
            ''' <summary>
            ''' AcFieldLen_14 covers 702 to 705.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_14() As [Char]
            ''' <summary>
            ''' AcFieldLen_15 covers 706 to 709.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_15() As [Char]
            ''' <summary>
            ''' AcFieldLen_16 covers 710 to 713, so the Balsheet group starts at 650 + 64 = 714.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AcFieldLen_16() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_n is one character at position 714 + (n − 1), and the group
            ''' covers 714 to 729.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_1() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_2 is at 715.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_2() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_3 is at 716.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_3() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_4 is at 717.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_4() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_5 is at 718.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_5() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_6 is at 719.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_6() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_7 is at 720.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_7() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_8 is at 721.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_8() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_9 is at 722.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_9() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_10 is at 723.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_10() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_11 is at 724.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_11() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_12 is at 725.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_12() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_13 is at 726.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_13() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_14 is at 727.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_14() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_15 is at 728.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_15() As [Char]
            ''' <summary>
            ''' AcFieldBalsheet_16 is at 729 and ends the segment groups. Four 4-character groups of
            ''' 64 positions and six 1-character groups of 16 give 256 + 96 = 352 positions, and 378
            ''' + 352 = 730, where AuditDate starts.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcFieldBalsheet_16() As [Char]
            ''' <summary>
            ''' The three audit stamps are 8 characters each: AuditDate at 730, AuditTime at 738
            ''' and AuditId at 746.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As [Char]
            ''' <summary>
            ''' AuditTime covers 738 to 745, between AuditDate at 730 to 737 and AuditId. It is
            ''' eight characters, not a DateTime, and the marshaler does no conversion, so
            ''' formatting and parsing are left to the caller.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As [Char]
            ''' <summary>
            ''' AuditId is the last field, so the record spans 754 characters from the start of
            ''' No. A record source must supply all 754 for these stamps to land where they are
            ''' declared. Any field added after AuditId makes the record longer than 754.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As [Char]
        End Structure

    End Structure

End Class
