Imports System.Runtime.InteropServices

Partial Public Class PERPAY
	
	Partial Public Structure M_ABT_AC_RULES
		Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Declaration order is the record layout: each field takes exactly its SizeConst
            ''' characters, placed inline one after another, 711 in all. Reordering, inserting or
            ''' resizing a field moves every later field and breaks reading of records in the
            ''' existing format.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend AcrDiNo() As Char
            ''' <summary>
            ''' AcrLvg sits at positions 3 to 4.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrLvg() As Char
            ''' <summary>
            ''' AcrSy sits at positions 5 to 6, which ends the 7-character head of the record. Every
            ''' later offset below counts from this point.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrSy() As Char
            ''' <summary>
            ''' The rate fields are ten 8-character slots at positions 7 to 86. AcrRate_n starts at
            ''' 7 + 8 × (n − 1), so AcrRate_3 starts at 23 and AcrRate_10 at 79.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrRate_1() As Char
            ''' <summary>
            ''' AcrRate_2 covers positions 15 to 22, right after AcrRate_1 at 7 to 14. Each slot is
            ''' a separate array field, so code cannot loop over the ten rates by index and must
            ''' name each field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrRate_2() As Char
            ''' <summary>
            ''' AcrRate_3 covers positions 23 to 30. A rate shorter than eight characters still
            ''' takes the full slot, because the next field starts at a fixed offset whatever the
            ''' content.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrRate_3() As Char
            ''' <summary>
            ''' AcrRate_4 covers positions 31 to 38. Like every array field in a structure, it is
            ''' Nothing until something assigns it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrRate_4() As Char
            ''' <summary>
            ''' AcrRate_5 covers positions 39 to 46, the midpoint of the rate block: five slots of 8
            ''' take 40 characters from 7.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrRate_5() As Char
            ''' <summary>
            ''' AcrRate_6 covers positions 47 to 54. The value is kept as raw characters, and this
            ''' structure does no numeric parsing or checking of it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrRate_6() As Char
            ''' <summary>
            ''' AcrRate_7 covers positions 55 to 62. Changing its SizeConst from 8 would shift
            ''' AcrRate_8 and every field after it by the same amount.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrRate_7() As Char
            ''' <summary>
            ''' AcrRate_8 covers positions 63 to 70, that is 7 + 8 × 7.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrRate_8() As Char
            ''' <summary>
            ''' AcrRate_9 covers positions 71 to 78.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrRate_9() As Char
            ''' <summary>
            ''' AcrRate_10 covers positions 79 to 86, the last rate slot. Position 87 begins the
            ''' carryover block.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrRate_10() As Char
            ''' <summary>
            ''' The carryover fields are ten 8-character slots at positions 87 to 166.
            ''' AcrCarryover_n starts at 87 + 8 × (n − 1), so AcrCarryover_10 starts at 159.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrCarryover_1() As Char
            ''' <summary>
            ''' AcrCarryover_2 covers positions 95 to 102. Each carryover slot sits exactly 80
            ''' positions after the rate slot with the same suffix, since 87 − 7 = 80, so AcrRate_2
            ''' at 15 pairs with 95 here.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrCarryover_2() As Char
            ''' <summary>
            ''' AcrCarryover_3 covers positions 103 to 110, which is 23 + 80.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrCarryover_3() As Char
            ''' <summary>
            ''' AcrCarryover_4 covers positions 111 to 118. Friend access means only code in the
            ''' same assembly can read or set it, and only through the enclosing structure, because
            ''' QDBIStruct is Private.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrCarryover_4() As Char
            ''' <summary>
            ''' AcrCarryover_5 covers positions 119 to 126.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrCarryover_5() As Char
            ''' <summary>
            ''' AcrCarryover_6 covers positions 127 to 134. The width matches the rate and maximum
            ''' slots, so all three 8-character groups have the same per-slot stride.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrCarryover_6() As Char
            ''' <summary>
            ''' AcrCarryover_7 covers positions 135 to 142.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrCarryover_7() As Char
            ''' <summary>
            ''' AcrCarryover_8 covers positions 143 to 150.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrCarryover_8() As Char
            ''' <summary>
            ''' AcrCarryover_9 covers positions 151 to 158, that is 87 + 8 × 8.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrCarryover_9() As Char
            ''' <summary>
            ''' AcrCarryover_10 covers positions 159 to 166. The maximum block begins directly at
            ''' 167.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrCarryover_10() As Char
            ''' <summary>
            ''' The maximum fields are ten 8-character slots at positions 167 to 246. AcrMax_n
            ''' starts at 167 + 8 × (n − 1), so AcrMax_5 starts at 199.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrMax_1() As Char
            ''' <summary>
            ''' AcrMax_2 covers positions 175 to 182. Every maximum slot lies 160 positions after
            ''' the rate slot with the same suffix and 80 after the carryover slot: 15 + 160 = 175.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrMax_2() As Char
            ''' <summary>
            ''' AcrMax_3 covers positions 183 to 190.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrMax_3() As Char
            ''' <summary>
            ''' AcrMax_4 covers positions 191 to 198.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrMax_4() As Char
            ''' <summary>
            ''' AcrMax_5 covers positions 199 to 206. Nothing in this structure compares it with the
            ''' matching rate or carryover, so any such rule is kept elsewhere.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrMax_5() As Char
            ''' <summary>
            ''' AcrMax_6 covers positions 207 to 214.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrMax_6() As Char
            ''' <summary>
            ''' AcrMax_7 covers positions 215 to 222.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrMax_7() As Char
            ''' <summary>
            ''' AcrMax_8 covers positions 223 to 230.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrMax_8() As Char
            ''' <summary>
            ''' AcrMax_9 covers positions 231 to 238.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrMax_9() As Char
            ''' <summary>
            ''' AcrMax_10 covers positions 239 to 246, which ends the three 80-character blocks that
            ''' together span 7 to 246, 240 characters in all.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrMax_10() As Char
            ''' <summary>
            ''' AcrCalcFte_1 to AcrCalcFte_10 are 2 characters each, at positions 247 to 266.
            ''' AcrCalcFte_n starts at 247 + 2 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrCalcFte_1() As Char
            ''' <summary>
            ''' AcrCalcFte_2 covers positions 249 to 250. The slots here narrow from 8 to 2
            ''' characters, so the stride for this block is 2, not 8.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrCalcFte_2() As Char
            ''' <summary>
            ''' AcrCalcFte_3 covers positions 251 to 252.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrCalcFte_3() As Char
            ''' <summary>
            ''' AcrCalcFte_4 covers positions 253 to 254.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrCalcFte_4() As Char
            ''' <summary>
            ''' AcrCalcFte_5 covers positions 255 to 256.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrCalcFte_5() As Char
            ''' <summary>
            ''' AcrCalcFte_6 covers positions 257 to 258. A one-character value still fills both
            ''' positions of the slot, since the block layout depends only on SizeConst.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrCalcFte_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrCalcFte_7() As Char
            ''' <summary>
            ''' AcrCalcFte_8 covers positions 261 to 262.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrCalcFte_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrCalcFte_9() As Char
            ''' <summary>
            ''' AcrCalcFte_10 covers positions 265 to 266. The FTE code block starts at 267.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrCalcFte_10() As Char
            ''' <summary>
            ''' AcrFteCode_1 to AcrFteCode_10 are 2 characters each, at positions 267 to 286.
            ''' AcrFteCode_n starts at 267 + 2 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrFteCode_1() As Char
            ''' <summary>
            ''' AcrFteCode_2 covers positions 269 to 270. Each code slot lies 20 positions after the
            ''' AcrCalcFte slot with the same suffix, since 267 − 247 = 20.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrFteCode_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrFteCode_3() As Char
            ''' <summary>
            ''' AcrFteCode_4 covers positions 273 to 274.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrFteCode_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrFteCode_5() As Char
            ''' <summary>
            ''' AcrFteCode_6 covers positions 277 to 278.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrFteCode_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrFteCode_7() As Char
            ''' <summary>
            ''' AcrFteCode_8 covers positions 281 to 282.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrFteCode_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrFteCode_9() As Char
            ''' <summary>
            ''' AcrFteCode_10 covers positions 285 to 286. The width changes back to 8 at 287 with
            ''' the AcrProbVal block.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrFteCode_10() As Char
            ''' <summary>
            ''' AcrProbVal_1 to AcrProbVal_10 are 8 characters each, at positions 287 to 366.
            ''' AcrProbVal_n starts at 287 + 8 × (n − 1), so AcrProbVal_10 starts at 359.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrProbVal_1() As Char
            ''' <summary>
            ''' AcrProbVal_2 covers positions 295 to 302. Mixing 2- and 8-character slots means
            ''' offsets past 247 cannot be found by a single stride from the start of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrProbVal_2() As Char
            ''' <summary>
            ''' AcrProbVal_3 covers positions 303 to 310.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrProbVal_3() As Char
            ''' <summary>
            ''' AcrProbVal_4 covers positions 311 to 318.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrProbVal_4() As Char
            ''' <summary>
            ''' AcrProbVal_5 covers positions 319 to 326.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrProbVal_5() As Char
            ''' <summary>
            ''' AcrProbVal_6 covers positions 327 to 334.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrProbVal_6() As Char
            ''' <summary>
            ''' AcrProbVal_7 covers positions 335 to 342.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrProbVal_7() As Char
            ''' <summary>
            ''' AcrProbVal_8 covers positions 343 to 350.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrProbVal_8() As Char
            ''' <summary>
            ''' AcrProbVal_9 covers positions 351 to 358.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrProbVal_9() As Char
            ''' <summary>
            ''' AcrProbVal_10 covers positions 359 to 366. The result slots that follow are ordered
            ''' as the rule codes first (367 to 386) and then the values (387 to 466).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrProbVal_10() As Char
            ''' <summary>
            ''' AcrResRule_1 to AcrResRule_10 are 2 characters each, at positions 367 to 386.
            ''' AcrResRule_n starts at 367 + 2 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrResRule_1() As Char
            ''' <summary>
            ''' AcrResRule_2 covers positions 369 to 370. The 2-character rule block sits between
            ''' the two 8-character value blocks, which places each AcrResVal_n exactly 100
            ''' positions after AcrProbVal_n.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrResRule_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrResRule_3() As Char
            ''' <summary>
            ''' AcrResRule_4 covers positions 373 to 374.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrResRule_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrResRule_5() As Char
            ''' <summary>
            ''' AcrResRule_6 covers positions 377 to 378.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrResRule_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrResRule_7() As Char
            ''' <summary>
            ''' AcrResRule_8 covers positions 381 to 382.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrResRule_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrResRule_9() As Char
            ''' <summary>
            ''' AcrResRule_10 covers positions 385 to 386.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrResRule_10() As Char
            ''' <summary>
            ''' AcrResVal_1 to AcrResVal_10 are 8 characters each, at positions 387 to 466.
            ''' AcrResVal_n starts at 387 + 8 × (n − 1), so AcrResVal_10 starts at 459.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrResVal_1() As Char
            ''' <summary>
            ''' AcrResVal_2 covers positions 395 to 402, which is AcrProbVal_2 at 295 plus 100.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrResVal_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrResVal_3() As Char
            ''' <summary>
            ''' AcrResVal_4 covers positions 411 to 418.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrResVal_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrResVal_5() As Char
            ''' <summary>
            ''' AcrResVal_6 covers positions 427 to 434.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrResVal_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrResVal_7() As Char
            ''' <summary>
            ''' AcrResVal_8 covers positions 443 to 450.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrResVal_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrResVal_9() As Char
            ''' <summary>
            ''' AcrResVal_10 covers positions 459 to 466, the last 8-character slot before the audit
            ''' block.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrResVal_10() As Char
            ''' <summary>
            ''' AcrRollCode_1 to AcrRollCode_10 are 2 characters each, at positions 467 to 486.
            ''' AcrRollCode_n starts at 467 + 2 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrRollCode_1() As Char
            ''' <summary>
            ''' AcrRollCode_2 covers positions 469 to 470. Each roll code lies 20 positions after
            ''' the AcrResRule slot with the same suffix, since 467 − 367 = 100 and the value block
            ''' between them is 80 wide, so the true gap is 100.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrRollCode_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrRollCode_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrRollCode_4() As Char
            ''' <summary>
            ''' AcrRollCode_5 covers positions 475 to 476.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrRollCode_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrRollCode_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrRollCode_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrRollCode_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrRollCode_9() As Char
            ''' <summary>
            ''' AcrRollCode_10 covers positions 485 to 486. The single-character indicators begin
            ''' right after, at 487.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrRollCode_10() As Char
            ''' <summary>
            ''' AcrMoInd_1 to AcrMoInd_120 are one character each, at positions 487 to 606.
            ''' AcrMoInd_n sits at 486 + n, so AcrMoInd_120 sits at 606.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_1() As Char
            ''' <summary>
            ''' AcrMoInd_2 sits at position 488. Each indicator is a one-element Char array rather
            ''' than a plain Char, so reading it still needs index 0, as in AcrMoInd_2(0).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_10() As Char
            ''' <summary>
            ''' AcrMoInd_11 sits at 497.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_12() As Char
            ''' <summary>
            ''' AcrMoInd_13 sits at 499.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_23() As Char
            ''' <summary>
            ''' AcrMoInd_24 sits at 510.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_30() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_31() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_32() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_33() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_34() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_35() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_36() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_37() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_38() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_39() As Char
            ''' <summary>
            ''' AcrMoInd_40 sits at 526.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_40() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_41() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_42() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_43() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_44() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_45() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_46() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_47() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_48() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_49() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_50() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_51() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_52() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_53() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_54() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_55() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_56() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_57() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_58() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_59() As Char
            ''' <summary>
            ''' AcrMoInd_60 sits at 546, at the midpoint of the 120-character block.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_60() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_61() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_62() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_63() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_64() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_65() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_66() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_67() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_68() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_69() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_70() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_71() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_72() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_73() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_74() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_75() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_76() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_77() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_78() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_79() As Char
            ''' <summary>
            ''' AcrMoInd_80 sits at 566.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_80() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_81() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_82() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_83() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_84() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_85() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_86() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_87() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_88() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_89() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_90() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_91() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_92() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_93() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_94() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_95() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_96() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_97() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_98() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_99() As Char
            ''' <summary>
            ''' AcrMoInd_100 sits at 586, which is 486 + 100.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_100() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_101() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_102() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_103() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_104() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_105() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_106() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_107() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_108() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_109() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_110() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_111() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_112() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_113() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_114() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_115() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_116() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_117() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_118() As Char
            ''' <summary>
            ''' AcrMoInd_119 sits at 605. The next field, AcrMoInd_120, is the last one before the
            ''' audit fields at 607.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_119() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrMoInd_120() As Char
            ''' <summary>
            ''' The three audit fields are 8 characters each, at positions 607 to 630. AcrAuditId
            ''' starts at 607.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrAuditId() As Char
            ''' <summary>
            ''' AcrAuditDate starts at 615 and holds 8 characters of text. Any date format inside it
            ''' is not checked here.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrAuditDate() As Char
            ''' <summary>
            ''' AcrAuditTime starts at 623 and ends at 630, the last position before the work
            ''' calendar block.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcrAuditTime() As Char
            ''' <summary>
            ''' AcrWorkCal_1 to AcrWorkCal_10 are 2 characters each, at positions 631 to 650.
            ''' AcrWorkCal_n starts at 631 + 2 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkCal_1() As Char
            ''' <summary>
            ''' AcrWorkCal_2 covers positions 633 to 634.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkCal_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkCal_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkCal_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkCal_5() As Char
            ''' <summary>
            ''' AcrWorkCal_6 covers positions 641 to 642.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkCal_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkCal_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkCal_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkCal_9() As Char
            ''' <summary>
            ''' AcrWorkCal_10 covers positions 649 to 650. The twenty work-day slots follow at 651.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkCal_10() As Char
            ''' <summary>
            ''' AcrWorkDay_1 to AcrWorkDay_20 are 2 characters each, at positions 651 to 690.
            ''' AcrWorkDay_n starts at 651 + 2 × (n − 1), so AcrWorkDay_20 starts at 689.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_1() As Char
            ''' <summary>
            ''' AcrWorkDay_2 covers positions 653 to 654. This block has twenty slots where the
            ''' other 2-character blocks have ten, so it spans 40 positions.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_9() As Char
            ''' <summary>
            ''' AcrWorkDay_10 covers positions 669 to 670. It ends the first half of the block, and
            ''' AcrWorkDay_11 starts at 671.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_10() As Char
            ''' <summary>
            ''' AcrWorkDay_11 covers positions 671 to 672, which is 651 + 2 × 10.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_18() As Char
            ''' <summary>
            ''' AcrWorkDay_19 covers positions 687 to 688. Only AcrWorkDay_20 remains before the
            ''' overflow block at 691.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrWorkDay_20() As Char
            ''' <summary>
            ''' AcrOverflow_1 to AcrOverflow_10 are 2 characters each, at positions 691 to 710.
            ''' AcrOverflow_n starts at 691 + 2 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrOverflow_1() As Char
            ''' <summary>
            ''' AcrOverflow_2 covers positions 693 to 694. Despite its name, it is an ordinary fixed
            ''' 2-character slot and holds no spill-over from earlier fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrOverflow_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrOverflow_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrOverflow_4() As Char
            ''' <summary>
            ''' AcrOverflow_5 covers positions 699 to 700.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrOverflow_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrOverflow_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrOverflow_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrOverflow_8() As Char
            ''' <summary>
            ''' AcrOverflow_9 covers positions 707 to 708. The closing total checks out: 7 + 3 × 80
            ''' + 2 × 20 + 80 + 20 + 80 + 20 + 120 + 24 + 20 + 40 + 20 = 711.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrOverflow_9() As Char
            ''' <summary>
            ''' AcrOverflow_10 covers positions 709 to 710 and closes the record at 711 characters.
            ''' A field added after it lengthens every record by its own width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcrOverflow_10() As Char
        End Structure

	End Structure
	
End Class
