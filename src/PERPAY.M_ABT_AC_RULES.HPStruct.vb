Imports System.Runtime.InteropServices

Partial Public Class PERPAY

#Region "    Indicator Rule Files"

    Partial Public Structure M_ABT_AC_RULES
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Fields are laid out in declaration order, because a Structure with no StructLayout
            ''' attribute uses sequential layout. Moving, inserting or resizing any field shifts
            ''' every later offset and changes the total width. Offsets in these comments count
            ''' characters from 0. Under the default Ansi character set each Char in these arrays
            ''' marshals as one byte, so the record is 498 bytes wide. A New HPStruct holds Nothing
            ''' in every array. Reading a record through the marshaller allocates each array at
            ''' exactly its SizeConst length, whatever the data holds.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrDiNo() As Char

            ''' <summary>
            ''' Starts at offset 2, right after the two-character first field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrLvg() As Char

            ''' <summary>
            ''' Starts at offset 4. The ten-slot groups begin right after it, at offset 6.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrSy() As Char

            ''' <summary>
            ''' Ten four-character slots, offsets 6 to 45. Slot n starts at 6 + 4 × (n − 1), so
            ''' AcrRate_10 starts at 42.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrRate_1() As Char

            ''' <summary>
            ''' AcrRate_2 occupies offsets 10 to 13. If AcrRate_1 were narrowed to two characters,
            ''' this slot and every later field would move back by two, to 8.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrRate_2() As Char

            ''' <summary>
            ''' Runs from offset 14 to 17.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrRate_3() As Char

            ''' <summary>
            ''' Runs from offset 18 to 21.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrRate_4() As Char

            ''' <summary>
            ''' Runs from offset 22 to 25.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrRate_5() As Char

            ''' <summary>
            ''' Runs from offset 26 to 29.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrRate_6() As Char

            ''' <summary>
            ''' Runs from offset 30 to 33.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrRate_7() As Char

            ''' <summary>
            ''' Runs from offset 34 to 37.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrRate_8() As Char

            ''' <summary>
            ''' Runs from offset 38 to 41.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrRate_9() As Char

            ''' <summary>
            ''' Ends at offset 45, so a fifth character here would push AcrCarryover_1 from 46 to
            ''' 47.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrRate_10() As Char

            ''' <summary>
            ''' Ten four-character slots, offsets 46 to 85. AcrCarryover_n starts at 46 + 4 × (n −
            ''' 1), so AcrCarryover_10 starts at 82.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrCarryover_1() As Char

            ''' <summary>
            ''' AcrCarryover_2 covers offsets 50 to 53. That is exactly 40 characters after
            ''' AcrRate_2, because each ten-slot group of four-character fields spans 40.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrCarryover_2() As Char

            ''' <summary>
            ''' Runs from offset 54 to 57.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrCarryover_3() As Char

            ''' <summary>
            ''' Runs from offset 58 to 61.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrCarryover_4() As Char

            ''' <summary>
            ''' Runs from offset 62 to 65.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrCarryover_5() As Char

            ''' <summary>
            ''' Runs from offset 66 to 69.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrCarryover_6() As Char

            ''' <summary>
            ''' Runs from offset 70 to 73.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrCarryover_7() As Char

            ''' <summary>
            ''' Runs from offset 74 to 77.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrCarryover_8() As Char

            ''' <summary>
            ''' Runs from offset 78 to 81.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrCarryover_9() As Char

            ''' <summary>
            ''' Ends at offset 85, just before AcrMax_1 at 86.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrCarryover_10() As Char

            ''' <summary>
            ''' Ten four-character slots, offsets 86 to 125. AcrMax_10 starts at 122.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrMax_1() As Char

            ''' <summary>
            ''' AcrMax_2 starts at 86 + 4 = 90 and ends at 93.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrMax_2() As Char

            ''' <summary>
            ''' Runs from offset 94 to 97.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrMax_3() As Char

            ''' <summary>
            ''' Runs from offset 98 to 101.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrMax_4() As Char

            ''' <summary>
            ''' Runs from offset 102 to 105.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrMax_5() As Char

            ''' <summary>
            ''' Runs from offset 106 to 109.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrMax_6() As Char

            ''' <summary>
            ''' Runs from offset 110 to 113.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrMax_7() As Char

            ''' <summary>
            ''' Runs from offset 114 to 117.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrMax_8() As Char

            ''' <summary>
            ''' Runs from offset 118 to 121.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrMax_9() As Char

            ''' <summary>
            ''' Ends at offset 125. The slot width then drops to two, so the next offsets advance by
            ''' 2 per slot instead of 4.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrMax_10() As Char

            ''' <summary>
            ''' The two-character groups begin here, with ten slots at offsets 126 to 145. Slot n
            ''' starts at 126 + 2 × (n − 1), so AcrCalcFte_10 sits at 144.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrCalcFte_1() As Char

            ''' <summary>
            ''' AcrCalcFte_2 starts at 126 + 2 = 128 and covers offsets 128 and 129.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrCalcFte_2() As Char

            ''' <summary>
            ''' Covers offsets 130 and 131.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrCalcFte_3() As Char

            ''' <summary>
            ''' Covers offsets 132 and 133.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrCalcFte_4() As Char

            ''' <summary>
            ''' Covers offsets 134 and 135.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrCalcFte_5() As Char

            ''' <summary>
            ''' Covers offsets 136 and 137.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrCalcFte_6() As Char

            ''' <summary>
            ''' Covers offsets 138 and 139.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrCalcFte_7() As Char

            ''' <summary>
            ''' Covers offsets 140 and 141.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrCalcFte_8() As Char

            ''' <summary>
            ''' Covers offsets 142 and 143.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrCalcFte_9() As Char

            ''' <summary>
            ''' Ends at offset 145, and AcrFteCode_1 follows at 146.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrCalcFte_10() As Char

            ''' <summary>
            ''' Ten two-character slots, offsets 146 to 165.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrFteCode_1() As Char

            ''' <summary>
            ''' AcrFteCode_2 starts at 146 + 2 = 148 and covers 148 and 149.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrFteCode_2() As Char

            ''' <summary>
            ''' Covers offsets 150 and 151.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrFteCode_3() As Char

            ''' <summary>
            ''' Covers offsets 152 and 153.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrFteCode_4() As Char

            ''' <summary>
            ''' Covers offsets 154 and 155.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrFteCode_5() As Char

            ''' <summary>
            ''' Covers offsets 156 and 157.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrFteCode_6() As Char

            ''' <summary>
            ''' Covers offsets 158 and 159.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrFteCode_7() As Char

            ''' <summary>
            ''' Covers offsets 160 and 161.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrFteCode_8() As Char

            ''' <summary>
            ''' Covers offsets 162 and 163.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrFteCode_9() As Char

            ''' <summary>
            ''' Covers offsets 164 and 165, the end of this group.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrFteCode_10() As Char

            ''' <summary>
            ''' Width returns to four characters per slot here, covering offsets 166 to 205.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrProbVal_1() As Char

            ''' <summary>
            ''' AcrProbVal_2 starts at 166 + 4 = 170 and runs to 173.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrProbVal_2() As Char

            ''' <summary>
            ''' Runs from offset 174 to 177.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrProbVal_3() As Char

            ''' <summary>
            ''' Runs from offset 178 to 181.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrProbVal_4() As Char

            ''' <summary>
            ''' Runs from offset 182 to 185.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrProbVal_5() As Char

            ''' <summary>
            ''' Runs from offset 186 to 189.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrProbVal_6() As Char

            ''' <summary>
            ''' Runs from offset 190 to 193.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrProbVal_7() As Char

            ''' <summary>
            ''' Runs from offset 194 to 197.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrProbVal_8() As Char

            ''' <summary>
            ''' Runs from offset 198 to 201.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrProbVal_9() As Char

            ''' <summary>
            ''' Starts at 202 and ends at 205, so AcrResRule_1 begins at 206.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrProbVal_10() As Char

            ''' <summary>
            ''' Ten two-character slots, offsets 206 to 225.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrResRule_1() As Char

            ''' <summary>
            ''' AcrResRule_2 starts at 206 + 2 = 208 and covers 208 and 209.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrResRule_2() As Char

            ''' <summary>
            ''' Covers offsets 210 and 211.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrResRule_3() As Char

            ''' <summary>
            ''' Covers offsets 212 and 213.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrResRule_4() As Char

            ''' <summary>
            ''' Covers offsets 214 and 215.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrResRule_5() As Char

            ''' <summary>
            ''' Covers offsets 216 and 217.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrResRule_6() As Char

            ''' <summary>
            ''' Covers offsets 218 and 219.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrResRule_7() As Char

            ''' <summary>
            ''' Covers offsets 220 and 221.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrResRule_8() As Char

            ''' <summary>
            ''' Covers offsets 222 and 223.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrResRule_9() As Char

            ''' <summary>
            ''' Ends at offset 225, and AcrResVal_1 begins at 226.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrResRule_10() As Char

            ''' <summary>
            ''' Ten four-character slots, offsets 226 to 265.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrResVal_1() As Char

            ''' <summary>
            ''' AcrResVal_2 starts at 226 + 4 = 230 and runs to 233.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrResVal_2() As Char

            ''' <summary>
            ''' Runs from offset 234 to 237.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrResVal_3() As Char

            ''' <summary>
            ''' Runs from offset 238 to 241.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrResVal_4() As Char

            ''' <summary>
            ''' Runs from offset 242 to 245.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrResVal_5() As Char

            ''' <summary>
            ''' Runs from offset 246 to 249.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrResVal_6() As Char

            ''' <summary>
            ''' Runs from offset 250 to 253.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrResVal_7() As Char

            ''' <summary>
            ''' Runs from offset 254 to 257.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrResVal_8() As Char

            ''' <summary>
            ''' Runs from offset 258 to 261.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrResVal_9() As Char

            ''' <summary>
            ''' Starts at 262, so the group ends at 265.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrResVal_10() As Char

            ''' <summary>
            ''' Ten two-character slots, offsets 266 to 285.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrRollCode_1() As Char

            ''' <summary>
            ''' AcrRollCode_2 starts at 266 + 2 = 268 and covers 268 and 269.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrRollCode_2() As Char

            ''' <summary>
            ''' Covers offsets 270 and 271.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrRollCode_3() As Char

            ''' <summary>
            ''' Covers offsets 272 and 273.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrRollCode_4() As Char

            ''' <summary>
            ''' Covers offsets 274 and 275.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrRollCode_5() As Char

            ''' <summary>
            ''' Covers offsets 276 and 277.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrRollCode_6() As Char

            ''' <summary>
            ''' Covers offsets 278 and 279.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrRollCode_7() As Char

            ''' <summary>
            ''' Covers offsets 280 and 281.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrRollCode_8() As Char

            ''' <summary>
            ''' Covers offsets 282 and 283.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrRollCode_9() As Char

            ''' <summary>
            ''' Covers offsets 284 and 285, the last two characters before the run of one-character
            ''' fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrRollCode_10() As Char

            ''' <summary>
            ''' 120 one-character fields, offsets 286 to 405. AcrMoInd_n sits at 285 + n, so
            ''' AcrMoInd_120 is at 405. Each is still a one-element Char array rather than a Char,
            ''' so its value has to be read as element 0.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_1() As Char

            ''' <summary>
            ''' AcrMoInd_2 sits at 285 + 2 = 287.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_2() As Char

            ''' <summary>
            ''' Sits at offset 288.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_3() As Char

            ''' <summary>
            ''' Sits at offset 289.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_4() As Char

            ''' <summary>
            ''' Sits at offset 290.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_5() As Char

            ''' <summary>
            ''' Sits at offset 291.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_6() As Char

            ''' <summary>
            ''' Sits at offset 292.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_7() As Char

            ''' <summary>
            ''' Sits at offset 293.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_8() As Char

            ''' <summary>
            ''' Sits at offset 294.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_9() As Char

            ''' <summary>
            ''' Sits at offset 295.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_10() As Char

            ''' <summary>
            ''' Sits at offset 296.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_11() As Char

            ''' <summary>
            ''' Sits at offset 297.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_12() As Char

            ''' <summary>
            ''' Sits at offset 298.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_13() As Char

            ''' <summary>
            ''' Sits at offset 299.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_14() As Char

            ''' <summary>
            ''' Sits at offset 300.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_15() As Char

            ''' <summary>
            ''' Sits at offset 301.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_16() As Char

            ''' <summary>
            ''' Sits at offset 302.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_17() As Char

            ''' <summary>
            ''' Sits at offset 303.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_18() As Char

            ''' <summary>
            ''' Sits at offset 304.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_19() As Char

            ''' <summary>
            ''' Sits at offset 305.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_20() As Char

            ''' <summary>
            ''' Sits at offset 306.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_21() As Char

            ''' <summary>
            ''' Sits at offset 307.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_22() As Char

            ''' <summary>
            ''' Sits at offset 308.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_23() As Char

            ''' <summary>
            ''' Sits at offset 309.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_24() As Char

            ''' <summary>
            ''' Sits at offset 310.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_25() As Char

            ''' <summary>
            ''' Sits at offset 311.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_26() As Char

            ''' <summary>
            ''' Sits at offset 312.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_27() As Char

            ''' <summary>
            ''' Sits at offset 313.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_28() As Char

            ''' <summary>
            ''' Sits at offset 314.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_29() As Char

            ''' <summary>
            ''' Sits at offset 315.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_30() As Char

            ''' <summary>
            ''' Sits at offset 316.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_31() As Char

            ''' <summary>
            ''' Sits at offset 317.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_32() As Char

            ''' <summary>
            ''' Sits at offset 318.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_33() As Char

            ''' <summary>
            ''' Sits at offset 319.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_34() As Char

            ''' <summary>
            ''' Sits at offset 320.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_35() As Char

            ''' <summary>
            ''' Sits at offset 321.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_36() As Char

            ''' <summary>
            ''' Sits at offset 322.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_37() As Char

            ''' <summary>
            ''' Sits at offset 323.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_38() As Char

            ''' <summary>
            ''' Sits at offset 324.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_39() As Char

            ''' <summary>
            ''' Sits at offset 325.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_40() As Char

            ''' <summary>
            ''' Sits at offset 326.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_41() As Char

            ''' <summary>
            ''' Sits at offset 327.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_42() As Char

            ''' <summary>
            ''' Sits at offset 328.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_43() As Char

            ''' <summary>
            ''' Sits at offset 329.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_44() As Char

            ''' <summary>
            ''' Sits at offset 330.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_45() As Char

            ''' <summary>
            ''' Sits at offset 331.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_46() As Char

            ''' <summary>
            ''' Sits at offset 332.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_47() As Char

            ''' <summary>
            ''' Sits at offset 333.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_48() As Char

            ''' <summary>
            ''' Sits at offset 334.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_49() As Char

            ''' <summary>
            ''' Sits at offset 335.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_50() As Char

            ''' <summary>
            ''' Sits at offset 336.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_51() As Char

            ''' <summary>
            ''' Sits at offset 337.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_52() As Char

            ''' <summary>
            ''' Sits at offset 338.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_53() As Char

            ''' <summary>
            ''' Sits at offset 339.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_54() As Char

            ''' <summary>
            ''' Sits at offset 340.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_55() As Char

            ''' <summary>
            ''' Sits at offset 341.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_56() As Char

            ''' <summary>
            ''' Sits at offset 342.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_57() As Char

            ''' <summary>
            ''' Sits at offset 343.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_58() As Char

            ''' <summary>
            ''' Sits at offset 344.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_59() As Char

            ''' <summary>
            ''' AcrMoInd_60 sits at 285 + 60 = 345, halfway through the 120 single characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_60() As Char

            ''' <summary>
            ''' Sits at offset 346.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_61() As Char

            ''' <summary>
            ''' Sits at offset 347.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_62() As Char

            ''' <summary>
            ''' Sits at offset 348.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_63() As Char

            ''' <summary>
            ''' Sits at offset 349.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_64() As Char

            ''' <summary>
            ''' Sits at offset 350.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_65() As Char

            ''' <summary>
            ''' Sits at offset 351.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_66() As Char

            ''' <summary>
            ''' Sits at offset 352.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_67() As Char

            ''' <summary>
            ''' Sits at offset 353.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_68() As Char

            ''' <summary>
            ''' Sits at offset 354.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_69() As Char

            ''' <summary>
            ''' Sits at offset 355.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_70() As Char

            ''' <summary>
            ''' Sits at offset 356.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_71() As Char

            ''' <summary>
            ''' Sits at offset 357.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_72() As Char

            ''' <summary>
            ''' Sits at offset 358.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_73() As Char

            ''' <summary>
            ''' Sits at offset 359.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_74() As Char

            ''' <summary>
            ''' Sits at offset 360.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_75() As Char

            ''' <summary>
            ''' Sits at offset 361.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_76() As Char

            ''' <summary>
            ''' Sits at offset 362.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_77() As Char

            ''' <summary>
            ''' Sits at offset 363.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_78() As Char

            ''' <summary>
            ''' Sits at offset 364.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_79() As Char

            ''' <summary>
            ''' Sits at offset 365.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_80() As Char

            ''' <summary>
            ''' Sits at offset 366.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_81() As Char

            ''' <summary>
            ''' Sits at offset 367.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_82() As Char

            ''' <summary>
            ''' Sits at offset 368.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_83() As Char

            ''' <summary>
            ''' Sits at offset 369.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_84() As Char

            ''' <summary>
            ''' Sits at offset 370.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_85() As Char

            ''' <summary>
            ''' Sits at offset 371.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_86() As Char

            ''' <summary>
            ''' Sits at offset 372.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_87() As Char

            ''' <summary>
            ''' Sits at offset 373.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_88() As Char

            ''' <summary>
            ''' Sits at offset 374.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_89() As Char

            ''' <summary>
            ''' Sits at offset 375.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_90() As Char

            ''' <summary>
            ''' Sits at offset 376.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_91() As Char

            ''' <summary>
            ''' Sits at offset 377.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_92() As Char

            ''' <summary>
            ''' Sits at offset 378.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_93() As Char

            ''' <summary>
            ''' Sits at offset 379.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_94() As Char

            ''' <summary>
            ''' Sits at offset 380.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_95() As Char

            ''' <summary>
            ''' Sits at offset 381.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_96() As Char

            ''' <summary>
            ''' Sits at offset 382.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_97() As Char

            ''' <summary>
            ''' Sits at offset 383.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_98() As Char

            ''' <summary>
            ''' Sits at offset 384.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_99() As Char

            ''' <summary>
            ''' Sits at offset 385.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_100() As Char

            ''' <summary>
            ''' Sits at offset 386.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_101() As Char

            ''' <summary>
            ''' Sits at offset 387.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_102() As Char

            ''' <summary>
            ''' Sits at offset 388.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_103() As Char

            ''' <summary>
            ''' Sits at offset 389.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_104() As Char

            ''' <summary>
            ''' Sits at offset 390.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_105() As Char

            ''' <summary>
            ''' Sits at offset 391.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_106() As Char

            ''' <summary>
            ''' Sits at offset 392.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_107() As Char

            ''' <summary>
            ''' Sits at offset 393.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_108() As Char

            ''' <summary>
            ''' Sits at offset 394.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_109() As Char

            ''' <summary>
            ''' Sits at offset 395.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_110() As Char

            ''' <summary>
            ''' Sits at offset 396.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_111() As Char

            ''' <summary>
            ''' Sits at offset 397.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_112() As Char

            ''' <summary>
            ''' Sits at offset 398.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_113() As Char

            ''' <summary>
            ''' Sits at offset 399.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_114() As Char

            ''' <summary>
            ''' Sits at offset 400.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_115() As Char

            ''' <summary>
            ''' Sits at offset 401.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_116() As Char

            ''' <summary>
            ''' Sits at offset 402.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_117() As Char

            ''' <summary>
            ''' Sits at offset 403.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_118() As Char

            ''' <summary>
            ''' Sits at offset 404.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_119() As Char

            ''' <summary>
            ''' The last one-character field, at 285 + 120 = 405. AcrAuditId follows directly at
            ''' 406, so adding or removing any AcrMoInd field moves the audit fields and everything
            ''' after them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AcrMoInd_120() As Char

            ''' <summary>
            ''' The three four-character fields here take offsets 406 to 417.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrAuditId() As Char

            ''' <summary>
            ''' Starts at offset 410.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrAuditDate() As Char

            ''' <summary>
            ''' Starts at offset 414. The next field begins at 418.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcrAuditTime() As Char

            ''' <summary>
            ''' Ten two-character slots, offsets 418 to 437.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkCal_1() As Char

            ''' <summary>
            ''' AcrWorkCal_2 starts at 418 + 2 = 420 and covers 420 and 421.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkCal_2() As Char

            ''' <summary>
            ''' Covers offsets 422 and 423.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkCal_3() As Char

            ''' <summary>
            ''' Covers offsets 424 and 425.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkCal_4() As Char

            ''' <summary>
            ''' Covers offsets 426 and 427.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkCal_5() As Char

            ''' <summary>
            ''' Covers offsets 428 and 429.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkCal_6() As Char

            ''' <summary>
            ''' Covers offsets 430 and 431.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkCal_7() As Char

            ''' <summary>
            ''' Covers offsets 432 and 433.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkCal_8() As Char

            ''' <summary>
            ''' Covers offsets 434 and 435.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkCal_9() As Char

            ''' <summary>
            ''' Covers offsets 436 and 437, just before AcrWorkDay_1 at 438.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkCal_10() As Char

            ''' <summary>
            ''' This group has twenty slots, not ten, so it spans 40 characters at offsets 438 to
            ''' 477. AcrWorkDay_n starts at 438 + 2 × (n − 1), so AcrWorkDay_20 starts at 476.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_1() As Char

            ''' <summary>
            ''' AcrWorkDay_2 starts at 438 + 2 = 440.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_2() As Char

            ''' <summary>
            ''' Covers offsets 442 and 443.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_3() As Char

            ''' <summary>
            ''' Covers offsets 444 and 445.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_4() As Char

            ''' <summary>
            ''' Covers offsets 446 and 447.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_5() As Char

            ''' <summary>
            ''' Covers offsets 448 and 449.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_6() As Char

            ''' <summary>
            ''' Covers offsets 450 and 451.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_7() As Char

            ''' <summary>
            ''' Covers offsets 452 and 453.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_8() As Char

            ''' <summary>
            ''' Covers offsets 454 and 455.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_9() As Char

            ''' <summary>
            ''' AcrWorkDay_10 covers 456 and 457. Unlike the ten-slot groups, this one does not end
            ''' here.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_10() As Char

            ''' <summary>
            ''' AcrWorkDay_11 starts at 438 + 2 × 10 = 458.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_11() As Char

            ''' <summary>
            ''' Covers offsets 460 and 461.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_12() As Char

            ''' <summary>
            ''' Covers offsets 462 and 463.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_13() As Char

            ''' <summary>
            ''' Covers offsets 464 and 465.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_14() As Char

            ''' <summary>
            ''' Covers offsets 466 and 467.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_15() As Char

            ''' <summary>
            ''' Covers offsets 468 and 469.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_16() As Char

            ''' <summary>
            ''' Covers offsets 470 and 471.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_17() As Char

            ''' <summary>
            ''' Covers offsets 472 and 473.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_18() As Char

            ''' <summary>
            ''' Covers offsets 474 and 475.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_19() As Char

            ''' <summary>
            ''' Covers 476 and 477. Because this group has twenty slots, AcrOverflow_1 begins at 478
            ''' rather than 458.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrWorkDay_20() As Char

            ''' <summary>
            ''' Ten two-character slots, offsets 478 to 497.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrOverflow_1() As Char

            ''' <summary>
            ''' AcrOverflow_2 starts at 478 + 2 = 480 and covers 480 and 481.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrOverflow_2() As Char

            ''' <summary>
            ''' Covers offsets 482 and 483.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrOverflow_3() As Char

            ''' <summary>
            ''' Covers offsets 484 and 485.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrOverflow_4() As Char

            ''' <summary>
            ''' Covers offsets 486 and 487.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrOverflow_5() As Char

            ''' <summary>
            ''' Covers offsets 488 and 489.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrOverflow_6() As Char

            ''' <summary>
            ''' Covers offsets 490 and 491.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrOverflow_7() As Char

            ''' <summary>
            ''' Covers offsets 492 and 493.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrOverflow_8() As Char

            ''' <summary>
            ''' Covers offsets 494 and 495, leaving the final two characters to AcrOverflow_10.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrOverflow_9() As Char

            ''' <summary>
            ''' This is the last field, so it closes the record at offset 497 and the full width is
            ''' 498. Adding a field after it lengthens the record without moving any earlier offset.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcrOverflow_10() As Char

        End Structure

    End Structure

#End Region

End Class
