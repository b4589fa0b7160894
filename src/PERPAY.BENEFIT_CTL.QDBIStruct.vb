' Lays out one fixed-width character record as a marshallable structure, nested privately inside
' BENEFIT_CTL, so only code within BENEFIT_CTL can name QDBIStruct. Each field is a Char array
' whose unmanaged width is pinned by MarshalAs ByValArray SizeConst. Because a VB Structure is
' laid out sequentially, the fields follow one another in declaration order: a 2-character key,
' two runs of 100 single-character slots, twelve 8-character slots, a 4-character gap and three
' 8-character audit fields, 326 characters in all. Offsets in the comments below count characters,
' not bytes. There are no methods here, only the record's pieces held as separate arrays for other
' members of BENEFIT_CTL to fill and read.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY

    Partial Public Structure BENEFIT_CTL
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Key takes character offsets 0 to 1 and comes first, so every later offset is shifted
            ''' by two; changing its SizeConst moves all the DiSig, Bcname, filler and audit
            ''' positions together. Like every array field here it is Nothing in a freshly declared
            ''' QDBIStruct, because the language does not allocate a Structure's array fields, so
            ''' code must assign an array before storing characters into it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Key As Char()


            ''' <summary>
            ''' First of 100 consecutive one-character fields occupying offsets 2 through 101, one
            ''' per position of the repeating group. Because they are separate named fields rather
            ''' than one array, code cannot index them: reading slot n means naming DiSig_n
            ''' explicitly. Slot n sits at offset 1 + n only while the names and their order stay in
            ''' step.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_1 As Char() '                    OCCURS 100 TIMES
            ''' <summary>
            ''' SizeConst 1 makes the unmanaged layout reserve exactly one character here whatever
            ''' managed array is assigned, so the record width never grows and the sequence alone
            ''' fixes every position.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_16 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_17 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_18 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_19 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_20 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_21 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_22 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_23 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_24 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_25 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_26 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_27 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_28 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_29 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_30 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_31 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_32 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_33 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_34 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_35 As Char()
            ''' <summary>
            ''' Worked position: DiSig_36 is the 36th slot, so it starts at offset 2 + (36 − 1) =
            ''' 37, one character after DiSig_35 at 36. Inserting or deleting any line in this run
            ''' would shift every later DiSig slot, and everything after them, by one.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_36 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_37 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_38 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_39 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_40 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_41 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_42 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_43 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_44 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_45 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_46 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_47 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_48 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_49 As Char()
            ''' <summary>
            ''' DiSig_50 is at offset 51, which splits the first run evenly: fifty slots at offsets
            ''' 2 to 51 and fifty at 52 to 101.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_50 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_51 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_52 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_53 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_54 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_55 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_56 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_57 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_58 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_59 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_60 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_61 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_62 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_63 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_64 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_65 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_66 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_67 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_68 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_69 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_70 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_71 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_72 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_73 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_74 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_75 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_76 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_77 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_78 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_79 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_80 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_81 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_82 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_83 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_84 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_85 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_86 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_87 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_88 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_89 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_90 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_91 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_92 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_93 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_94 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_95 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_96 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_97 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_98 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_99 As Char()
            ''' <summary>
            ''' DiSig_100 ends the first run at offset 101. The count of 100 matches the trailing
            ''' comment on DiSig_1, and a 101st field would push the second run to start at 103
            ''' instead of 102.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig_100 As Char()

            ''' <summary>
            ''' A second run of 100 one-character fields follows directly, at offsets 102 through
            ''' 201, with the same shape as the first. Slot n of this run sits 100 characters after
            ''' slot n of the first, so DiSig1_n is at offset 101 + n.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_1 As Char() '                    OCCURS 100 TIMES
            ''' <summary>
            ''' Example: DiSig1_2 lands at offset 103 and DiSig_2 at offset 3, exactly 100 apart.
            ''' That holds for every matching pair only while both runs keep all 100 fields in
            ''' numeric order.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_16 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_17 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_18 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_19 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_20 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_21 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_22 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_23 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_24 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_25 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_26 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_27 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_28 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_29 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_30 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_31 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_32 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_33 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_34 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_35 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_36 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_37 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_38 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_39 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_40 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_41 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_42 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_43 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_44 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_45 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_46 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_47 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_48 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_49 As Char()
            ''' <summary>
            ''' DiSig1_50 is at offset 151, halfway through the second run. Its name differs from
            ''' the first run's only by the 1 before the underscore, so swapping DiSig_ for DiSig1_
            ''' still compiles but writes into the other run.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_50 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_51 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_52 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_53 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_54 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_55 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_56 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_57 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_58 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_59 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_60 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_61 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_62 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_63 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_64 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_65 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_66 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_67 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_68 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_69 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_70 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_71 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_72 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_73 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_74 As Char()
            ''' <summary>
            ''' DiSig1_75 is at offset 176, by the same rule as the first run: 101 + 75 = 176.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_75 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_76 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_77 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_78 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_79 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_80 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_81 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_82 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_83 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_84 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_85 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_86 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_87 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_88 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_89 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_90 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_91 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_92 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_93 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_94 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_95 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_96 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_97 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_98 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_99 As Char()
            ''' <summary>
            ''' DiSig1_100 closes the single-character section at offset 201, so the two runs
            ''' together take 200 characters after the key.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiSig1_100 As Char()

            ''' <summary>
            ''' Twelve 8-character fields start at offset 202, matching the count in the trailing
            ''' comment, and Bcname_n begins at 202 + 8 × (n − 1). For example, Bcname_5 starts at
            ''' 202 + 32 = 234 and ends at 241. A value shorter than eight characters still occupies
            ''' all eight positions in the unmanaged layout, so the next name's offset never moves.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Bcname_1 As Char() '                    OCCURS 12 TIMES
            ''' <summary>
            ''' Bcname_2 covers offsets 210 through 217. Each of these twelve is a separate
            ''' 8-element array, so names are set and read one field at a time rather than as one
            ''' 96-character block.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Bcname_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Bcname_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Bcname_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Bcname_5 As Char()
            ''' <summary>
            ''' Bcname_6 runs from offset 242 to 249, so the first six names fill 202 through 249
            ''' and the last six fill 250 through 297.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Bcname_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Bcname_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Bcname_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Bcname_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Bcname_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Bcname_11 As Char()
            ''' <summary>
            ''' Bcname_12, the last slot, covers offsets 290 through 297, so the twelve names
            ''' together span 96 characters starting at 202.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Bcname_12 As Char()
            ''' <summary>
            ''' Filler reserves offsets 298 through 301 and has no named meaning, but it keeps the
            ''' audit fields starting at 302. Removing it or changing its SizeConst would misplace
            ''' all three audit fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Filler As Char()

            'AUDIT HISTORY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId As Char()
            ''' <summary>
            ''' AuditDate covers offsets 310 through 317, directly after AuditId at 302 through 309.
            ''' It is held as eight raw characters rather than a date type, so any parsing or
            ''' formatting of it happens outside this structure.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate As Char()
            ''' <summary>
            ''' AuditTime, at offsets 318 through 325, is the final field, so the layout declared
            ''' here ends after 326 characters: 2 + 100 + 100 + 96 + 4 + 24.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime As Char()

        End Structure

    End Structure


End Class
