Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetBase.RecordIO
#If Not Win64 Then
Imports LorroZo.VB6PlatformServices
#End If

Partial Public Class PERPAY

    Partial Public Structure D_CALENDAR
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' HPStruct lays out one calendar record as fixed-width character fields, 474
            ''' characters in all. Fields are placed in declaration order and each SizeConst fixes a
            ''' width, so the offsets noted below hold only while no field is added, removed,
            ''' reordered or resized. Any such change moves every later field and breaks reading
            ''' records written with the old layout. Widths are counted in characters; the bytes
            ''' each character takes follow the character set the structure marshals with. The named
            ''' argument is written sizeconst, and since Visual Basic ignores case it binds to
            ''' SizeConst. Array fields in a Structure start as Nothing, so a fresh HPStruct holds
            ''' no arrays until each is allocated at its declared length. DiNo takes offsets 0 to 1.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray,
                                               sizeconst:=2)> _
            Friend DiNo() As Char
            ''' <summary>
            ''' YrNo takes offsets 2 to 3.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=2)> _
            Friend YrNo() As Char
            ''' <summary>
            ''' Calendar is four characters, at offsets 4 to 7.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=4)> _
            Friend Calendar() As Char
            ''' <summary>
            ''' Dist takes offsets 8 to 9. It is a separate field from DiNo, and nothing in this
            ''' structure keeps the two in step.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=2)> _
            Friend Dist() As Char
            ''' <summary>
            ''' Year takes offsets 10 to 11. Like Dist, it is independent of YrNo, and nothing here
            ''' makes them match.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=2)> _
            Friend Year() As Char
            ''' <summary>
            ''' Name is 30 characters, at offsets 12 to 41. Text longer than 30 characters has no
            ''' room and must be cut before it is stored. Shorter text still has to fill all 30
            ''' positions, and the pad character is not set here.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=30)> _
            Friend Name() As Char
            ''' <summary>
            ''' ContractFrom takes offsets 42 to 45, and ContractTo follows at 46 to 49. Both are
            ''' four characters wide.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=4)> _
            Friend ContractFrom() As Char
            ''' <summary>
            ''' The sizeconst of 4 here is what places WorkDays at 50. Any change in this width
            ''' shifts every later offset by the same amount, so a width of 6 would move Day_1 from
            ''' 62 to 64 and the record total from 474 to 476.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=4)> _
            Friend ContractTo() As Char
            ''' <summary>
            ''' WorkDays takes offsets 50 to 53. It is held as characters rather than as a number,
            ''' so any arithmetic on it comes only after the value is converted.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=4)> _
            Friend WorkDays() As Char
            ''' <summary>
            ''' HoursPerDay takes offsets 54 to 57. Like WorkDays, it is text, so its value needs
            ''' converting before any arithmetic.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=4)> _
            Friend HoursPerDay() As Char
            ''' <summary>
            ''' MonthsPerYear takes offsets 58 to 61. It is the last of the leading fields, which
            ''' total 62 characters before the per-day flags begin.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=4)> _
            Friend MonthsPerYear() As Char
            ''' <summary>
            ''' Day_1 sits at offset 62. Each Day_n is one character at offset 61 + n, so Day_100
            ''' sits at 161 and Day_366 at 427. These are 366 separate fields, not one array, so
            ''' there is no index to loop over in this structure. A day's place in the record still
            ''' follows the formula above.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_1() As Char
            ''' <summary>
            ''' Day_2 sits at offset 63, directly after Day_1 at 62. Fields follow one another in
            ''' declaration order, so this offset holds only while no flag is inserted or dropped
            ''' among them.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_2() As Char
            ''' <summary>
            ''' Day_3 is at offset 64, which is 61 + 3.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_3() As Char
            ''' <summary>
            ''' Day_4 takes offset 65, and 408 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_4() As Char
            ''' <summary>
            ''' Day_5 is at offset 66, so Day_1 through Day_5 fill offsets 62 to 66.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_5() As Char
            ''' <summary>
            ''' Day_6 is at offset 67, 361 positions before StartDate at 428. Once allocated at its
            ''' declared length of 1, its only valid index is 0.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_6() As Char
            ''' <summary>
            ''' Day_7 sits at offset 68, one past Day_6.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_7() As Char
            ''' <summary>
            ''' Day_8 is at offset 69, which is 61 + 8.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_8() As Char
            ''' <summary>
            ''' Day_9 takes offset 70, and 403 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_9() As Char
            ''' <summary>
            ''' Day_10 is at offset 71, so Day_1 through Day_10 fill offsets 62 to 71.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_10() As Char
            ''' <summary>
            ''' Day_11 is at offset 72, 356 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_11() As Char
            ''' <summary>
            ''' Day_12 sits at offset 73, one past Day_11.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_12() As Char
            ''' <summary>
            ''' Day_13 is at offset 74, which is 61 + 13.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_13() As Char
            ''' <summary>
            ''' Day_14 takes offset 75, and 398 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_14() As Char
            ''' <summary>
            ''' Day_15 is at offset 76, so Day_1 through Day_15 fill offsets 62 to 76.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_15() As Char
            ''' <summary>
            ''' Day_16 is at offset 77, 351 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_16() As Char
            ''' <summary>
            ''' Day_17 sits at offset 78, one past Day_16.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_17() As Char
            ''' <summary>
            ''' Day_18 is at offset 79, which is 61 + 18.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_18() As Char
            ''' <summary>
            ''' Day_19 takes offset 80, and 393 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_19() As Char
            ''' <summary>
            ''' Day_20 is at offset 81, so Day_1 through Day_20 fill offsets 62 to 81.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_20() As Char
            ''' <summary>
            ''' Day_21 is at offset 82, 346 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_21() As Char
            ''' <summary>
            ''' Day_22 sits at offset 83, one past Day_21.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_22() As Char
            ''' <summary>
            ''' Day_23 is at offset 84, which is 61 + 23.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_23() As Char
            ''' <summary>
            ''' Day_24 takes offset 85, and 388 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_24() As Char
            ''' <summary>
            ''' Day_25 is at offset 86, so Day_1 through Day_25 fill offsets 62 to 86.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_25() As Char
            ''' <summary>
            ''' Day_26 is at offset 87, 341 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_26() As Char
            ''' <summary>
            ''' Day_27 sits at offset 88, one past Day_26.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_27() As Char
            ''' <summary>
            ''' Day_28 is at offset 89, which is 61 + 28.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_28() As Char
            ''' <summary>
            ''' Day_29 takes offset 90, and 383 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_29() As Char
            ''' <summary>
            ''' Day_30 is at offset 91, so Day_1 through Day_30 fill offsets 62 to 91.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_30() As Char
            ''' <summary>
            ''' Day_31 is at offset 92, 336 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_31() As Char
            ''' <summary>
            ''' Day_32 sits at offset 93, one past Day_31.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_32() As Char
            ''' <summary>
            ''' Day_33 is at offset 94, which is 61 + 33.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_33() As Char
            ''' <summary>
            ''' Day_34 takes offset 95, and 378 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_34() As Char
            ''' <summary>
            ''' Day_35 is at offset 96, so Day_1 through Day_35 fill offsets 62 to 96.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_35() As Char
            ''' <summary>
            ''' Day_36 is at offset 97, 331 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_36() As Char
            ''' <summary>
            ''' Day_37 sits at offset 98, one past Day_36.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_37() As Char
            ''' <summary>
            ''' Day_38 is at offset 99, which is 61 + 38.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_38() As Char
            ''' <summary>
            ''' Day_39 takes offset 100, and 373 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_39() As Char
            ''' <summary>
            ''' Day_40 is at offset 101, so Day_1 through Day_40 fill offsets 62 to 101.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_40() As Char
            ''' <summary>
            ''' Day_41 is at offset 102, 326 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_41() As Char
            ''' <summary>
            ''' Day_42 sits at offset 103, one past Day_41.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_42() As Char
            ''' <summary>
            ''' Day_43 is at offset 104, which is 61 + 43.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_43() As Char
            ''' <summary>
            ''' Day_44 takes offset 105, and 368 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_44() As Char
            ''' <summary>
            ''' Day_45 is at offset 106, so Day_1 through Day_45 fill offsets 62 to 106.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_45() As Char
            ''' <summary>
            ''' Day_46 is at offset 107, 321 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_46() As Char
            ''' <summary>
            ''' Day_47 sits at offset 108, one past Day_46.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_47() As Char
            ''' <summary>
            ''' Day_48 is at offset 109, which is 61 + 48.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_48() As Char
            ''' <summary>
            ''' Day_49 takes offset 110, and 363 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_49() As Char
            ''' <summary>
            ''' Day_50 is at offset 111, so Day_1 through Day_50 fill offsets 62 to 111.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_50() As Char
            ''' <summary>
            ''' Day_51 is at offset 112, 316 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_51() As Char
            ''' <summary>
            ''' Day_52 sits at offset 113, one past Day_51.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_52() As Char
            ''' <summary>
            ''' Day_53 is at offset 114, which is 61 + 53.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_53() As Char
            ''' <summary>
            ''' Day_54 takes offset 115, and 358 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_54() As Char
            ''' <summary>
            ''' Day_55 is at offset 116, so Day_1 through Day_55 fill offsets 62 to 116.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_55() As Char
            ''' <summary>
            ''' Day_56 is at offset 117, 311 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_56() As Char
            ''' <summary>
            ''' Day_57 sits at offset 118, one past Day_56.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_57() As Char
            ''' <summary>
            ''' Day_58 is at offset 119, which is 61 + 58.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_58() As Char
            ''' <summary>
            ''' Day_59 takes offset 120, and 353 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_59() As Char
            ''' <summary>
            ''' Day_60 is at offset 121, so Day_1 through Day_60 fill offsets 62 to 121.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_60() As Char
            ''' <summary>
            ''' Day_61 is at offset 122, 306 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_61() As Char
            ''' <summary>
            ''' Day_62 sits at offset 123, one past Day_61.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_62() As Char
            ''' <summary>
            ''' Day_63 is at offset 124, which is 61 + 63.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_63() As Char
            ''' <summary>
            ''' Day_64 takes offset 125, and 348 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_64() As Char
            ''' <summary>
            ''' Day_65 is at offset 126, so Day_1 through Day_65 fill offsets 62 to 126.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_65() As Char
            ''' <summary>
            ''' Day_66 is at offset 127, 301 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_66() As Char
            ''' <summary>
            ''' Day_67 sits at offset 128, one past Day_66.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_67() As Char
            ''' <summary>
            ''' Day_68 is at offset 129, which is 61 + 68.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_68() As Char
            ''' <summary>
            ''' Day_69 takes offset 130, and 343 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_69() As Char
            ''' <summary>
            ''' Day_70 is at offset 131, so Day_1 through Day_70 fill offsets 62 to 131.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_70() As Char
            ''' <summary>
            ''' Day_71 is at offset 132, 296 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_71() As Char
            ''' <summary>
            ''' Day_72 sits at offset 133, one past Day_71.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_72() As Char
            ''' <summary>
            ''' Day_73 is at offset 134, which is 61 + 73.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_73() As Char
            ''' <summary>
            ''' Day_74 takes offset 135, and 338 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_74() As Char
            ''' <summary>
            ''' Day_75 is at offset 136, so Day_1 through Day_75 fill offsets 62 to 136.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_75() As Char
            ''' <summary>
            ''' Day_76 is at offset 137, 291 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_76() As Char
            ''' <summary>
            ''' Day_77 sits at offset 138, one past Day_76.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_77() As Char
            ''' <summary>
            ''' Day_78 is at offset 139, which is 61 + 78.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_78() As Char
            ''' <summary>
            ''' Day_79 takes offset 140, and 333 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_79() As Char
            ''' <summary>
            ''' Day_80 is at offset 141, so Day_1 through Day_80 fill offsets 62 to 141.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_80() As Char
            ''' <summary>
            ''' Day_81 is at offset 142, 286 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_81() As Char
            ''' <summary>
            ''' Day_82 sits at offset 143, one past Day_81.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_82() As Char
            ''' <summary>
            ''' Day_83 is at offset 144, which is 61 + 83.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_83() As Char
            ''' <summary>
            ''' Day_84 takes offset 145, and 328 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_84() As Char
            ''' <summary>
            ''' Day_85 is at offset 146, so Day_1 through Day_85 fill offsets 62 to 146.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_85() As Char
            ''' <summary>
            ''' Day_86 is at offset 147, 281 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_86() As Char
            ''' <summary>
            ''' Day_87 sits at offset 148, one past Day_86.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_87() As Char
            ''' <summary>
            ''' Day_88 is at offset 149, which is 61 + 88.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_88() As Char
            ''' <summary>
            ''' Day_89 takes offset 150, and 323 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_89() As Char
            ''' <summary>
            ''' Day_90 is at offset 151, so Day_1 through Day_90 fill offsets 62 to 151.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_90() As Char
            ''' <summary>
            ''' Day_91 is at offset 152, 276 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_91() As Char
            ''' <summary>
            ''' Day_92 sits at offset 153, one past Day_91.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_92() As Char
            ''' <summary>
            ''' Day_93 is at offset 154, which is 61 + 93.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_93() As Char
            ''' <summary>
            ''' Day_94 takes offset 155, and 318 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_94() As Char
            ''' <summary>
            ''' Day_95 is at offset 156, so Day_1 through Day_95 fill offsets 62 to 156.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_95() As Char
            ''' <summary>
            ''' Day_96 is at offset 157, 271 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_96() As Char
            ''' <summary>
            ''' Day_97 sits at offset 158, one past Day_96.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_97() As Char
            ''' <summary>
            ''' Day_98 is at offset 159, which is 61 + 98.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_98() As Char
            ''' <summary>
            ''' Day_99 takes offset 160, and 313 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_99() As Char
            ''' <summary>
            ''' Day_100 is the hundredth flag, and the 99 flags before it take offsets 62 to 160 at
            ''' one character each.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_100() As Char
            ''' <summary>
            ''' Day_101 is at offset 162, 266 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_101() As Char
            ''' <summary>
            ''' Day_102 sits at offset 163, one past Day_101.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_102() As Char
            ''' <summary>
            ''' Day_103 is at offset 164, which is 61 + 103.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_103() As Char
            ''' <summary>
            ''' Day_104 takes offset 165, and 308 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_104() As Char
            ''' <summary>
            ''' Day_105 is at offset 166, so Day_1 through Day_105 fill offsets 62 to 166.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_105() As Char
            ''' <summary>
            ''' Day_106 is at offset 167, 261 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_106() As Char
            ''' <summary>
            ''' Day_107 sits at offset 168, one past Day_106.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_107() As Char
            ''' <summary>
            ''' Day_108 is at offset 169, which is 61 + 108.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_108() As Char
            ''' <summary>
            ''' Day_109 takes offset 170, and 303 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_109() As Char
            ''' <summary>
            ''' Day_110 is at offset 171, so Day_1 through Day_110 fill offsets 62 to 171.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_110() As Char
            ''' <summary>
            ''' Day_111 is at offset 172, 256 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_111() As Char
            ''' <summary>
            ''' Day_112 sits at offset 173, one past Day_111.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_112() As Char
            ''' <summary>
            ''' Day_113 is at offset 174, which is 61 + 113.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_113() As Char
            ''' <summary>
            ''' Day_114 takes offset 175, and 298 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_114() As Char
            ''' <summary>
            ''' Day_115 is at offset 176, so Day_1 through Day_115 fill offsets 62 to 176.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_115() As Char
            ''' <summary>
            ''' Day_116 is at offset 177, 251 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_116() As Char
            ''' <summary>
            ''' Day_117 sits at offset 178, one past Day_116.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_117() As Char
            ''' <summary>
            ''' Day_118 is at offset 179, which is 61 + 118.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_118() As Char
            ''' <summary>
            ''' Day_119 takes offset 180, and 293 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_119() As Char
            ''' <summary>
            ''' Day_120 is at offset 181, so Day_1 through Day_120 fill offsets 62 to 181.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_120() As Char
            ''' <summary>
            ''' Day_121 is at offset 182, 246 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_121() As Char
            ''' <summary>
            ''' Day_122 sits at offset 183, one past Day_121.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_122() As Char
            ''' <summary>
            ''' Day_123 is at offset 184, which is 61 + 123.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_123() As Char
            ''' <summary>
            ''' Day_124 takes offset 185, and 288 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_124() As Char
            ''' <summary>
            ''' Day_125 is at offset 186, so Day_1 through Day_125 fill offsets 62 to 186.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_125() As Char
            ''' <summary>
            ''' Day_126 is at offset 187, 241 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_126() As Char
            ''' <summary>
            ''' Day_127 sits at offset 188, one past Day_126.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_127() As Char
            ''' <summary>
            ''' Day_128 is at offset 189, which is 61 + 128.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_128() As Char
            ''' <summary>
            ''' Day_129 takes offset 190, and 283 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_129() As Char
            ''' <summary>
            ''' Day_130 is at offset 191, so Day_1 through Day_130 fill offsets 62 to 191.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_130() As Char
            ''' <summary>
            ''' Day_131 is at offset 192, 236 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_131() As Char
            ''' <summary>
            ''' Day_132 sits at offset 193, one past Day_131.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_132() As Char
            ''' <summary>
            ''' Day_133 is at offset 194, which is 61 + 133.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_133() As Char
            ''' <summary>
            ''' Day_134 takes offset 195, and 278 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_134() As Char
            ''' <summary>
            ''' Day_135 is at offset 196, so Day_1 through Day_135 fill offsets 62 to 196.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_135() As Char
            ''' <summary>
            ''' Day_136 is at offset 197, 231 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_136() As Char
            ''' <summary>
            ''' Day_137 sits at offset 198, one past Day_136.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_137() As Char
            ''' <summary>
            ''' Day_138 is at offset 199, which is 61 + 138.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_138() As Char
            ''' <summary>
            ''' Day_139 takes offset 200, and 273 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_139() As Char
            ''' <summary>
            ''' Day_140 is at offset 201, so Day_1 through Day_140 fill offsets 62 to 201.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_140() As Char
            ''' <summary>
            ''' Day_141 is at offset 202, 226 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_141() As Char
            ''' <summary>
            ''' Day_142 sits at offset 203, one past Day_141.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_142() As Char
            ''' <summary>
            ''' Day_143 is at offset 204, which is 61 + 143.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_143() As Char
            ''' <summary>
            ''' Day_144 takes offset 205, and 268 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_144() As Char
            ''' <summary>
            ''' Day_145 is at offset 206, so Day_1 through Day_145 fill offsets 62 to 206.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_145() As Char
            ''' <summary>
            ''' Day_146 is at offset 207, 221 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_146() As Char
            ''' <summary>
            ''' Day_147 sits at offset 208, one past Day_146.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_147() As Char
            ''' <summary>
            ''' Day_148 is at offset 209, which is 61 + 148.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_148() As Char
            ''' <summary>
            ''' Day_149 takes offset 210, and 263 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_149() As Char
            ''' <summary>
            ''' Day_150 is at offset 211, so Day_1 through Day_150 fill offsets 62 to 211.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_150() As Char
            ''' <summary>
            ''' Day_151 is at offset 212, 216 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_151() As Char
            ''' <summary>
            ''' Day_152 sits at offset 213, one past Day_151.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_152() As Char
            ''' <summary>
            ''' Day_153 is at offset 214, which is 61 + 153.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_153() As Char
            ''' <summary>
            ''' Day_154 takes offset 215, and 258 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_154() As Char
            ''' <summary>
            ''' Day_155 is at offset 216, so Day_1 through Day_155 fill offsets 62 to 216.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_155() As Char
            ''' <summary>
            ''' Day_156 is at offset 217, 211 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_156() As Char
            ''' <summary>
            ''' Day_157 sits at offset 218, one past Day_156.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_157() As Char
            ''' <summary>
            ''' Day_158 is at offset 219, which is 61 + 158.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_158() As Char
            ''' <summary>
            ''' Day_159 takes offset 220, and 253 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_159() As Char
            ''' <summary>
            ''' Day_160 is at offset 221, so Day_1 through Day_160 fill offsets 62 to 221.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_160() As Char
            ''' <summary>
            ''' Day_161 is at offset 222, 206 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_161() As Char
            ''' <summary>
            ''' Day_162 sits at offset 223, one past Day_161.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_162() As Char
            ''' <summary>
            ''' Day_163 is at offset 224, which is 61 + 163.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_163() As Char
            ''' <summary>
            ''' Day_164 takes offset 225, and 248 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_164() As Char
            ''' <summary>
            ''' Day_165 is at offset 226, so Day_1 through Day_165 fill offsets 62 to 226.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_165() As Char
            ''' <summary>
            ''' Day_166 is at offset 227, 201 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_166() As Char
            ''' <summary>
            ''' Day_167 sits at offset 228, one past Day_166.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_167() As Char
            ''' <summary>
            ''' Day_168 is at offset 229, which is 61 + 168.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_168() As Char
            ''' <summary>
            ''' Day_169 takes offset 230, and 243 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_169() As Char
            ''' <summary>
            ''' Day_170 is at offset 231, so Day_1 through Day_170 fill offsets 62 to 231.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_170() As Char
            ''' <summary>
            ''' Day_171 is at offset 232, 196 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_171() As Char
            ''' <summary>
            ''' Day_172 sits at offset 233, one past Day_171.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_172() As Char
            ''' <summary>
            ''' Day_173 is at offset 234, which is 61 + 173.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_173() As Char
            ''' <summary>
            ''' Day_174 takes offset 235, and 238 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_174() As Char
            ''' <summary>
            ''' Day_175 is at offset 236, so Day_1 through Day_175 fill offsets 62 to 236.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_175() As Char
            ''' <summary>
            ''' Day_176 is at offset 237, 191 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_176() As Char
            ''' <summary>
            ''' Day_177 sits at offset 238, one past Day_176.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_177() As Char
            ''' <summary>
            ''' Day_178 is at offset 239, which is 61 + 178.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_178() As Char
            ''' <summary>
            ''' Day_179 takes offset 240, and 233 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_179() As Char
            ''' <summary>
            ''' Day_180 is at offset 241, so Day_1 through Day_180 fill offsets 62 to 241.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_180() As Char
            ''' <summary>
            ''' Day_181 is at offset 242, 186 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_181() As Char
            ''' <summary>
            ''' Day_182 sits at offset 243, one past Day_181.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_182() As Char
            ''' <summary>
            ''' Day_183 is at offset 244 and closes the first half of the 366 flags, since 366 / 2 =
            ''' 183, so that half spans offsets 62 to 244.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_183() As Char
            ''' <summary>
            ''' Day_184 opens the second half at offset 245, and 228 characters of the record follow
            ''' it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_184() As Char
            ''' <summary>
            ''' Day_185 is at offset 246, so Day_1 through Day_185 fill offsets 62 to 246.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_185() As Char
            ''' <summary>
            ''' Day_186 is at offset 247, 181 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_186() As Char
            ''' <summary>
            ''' Day_187 sits at offset 248, one past Day_186.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_187() As Char
            ''' <summary>
            ''' Day_188 is at offset 249, which is 61 + 188.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_188() As Char
            ''' <summary>
            ''' Day_189 takes offset 250, and 223 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_189() As Char
            ''' <summary>
            ''' Day_190 is at offset 251, so Day_1 through Day_190 fill offsets 62 to 251.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_190() As Char
            ''' <summary>
            ''' Day_191 is at offset 252, 176 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_191() As Char
            ''' <summary>
            ''' Day_192 sits at offset 253, one past Day_191.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_192() As Char
            ''' <summary>
            ''' Day_193 is at offset 254, which is 61 + 193.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_193() As Char
            ''' <summary>
            ''' Day_194 takes offset 255, and 218 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_194() As Char
            ''' <summary>
            ''' Day_195 is at offset 256, so Day_1 through Day_195 fill offsets 62 to 256.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_195() As Char
            ''' <summary>
            ''' Day_196 is at offset 257, 171 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_196() As Char
            ''' <summary>
            ''' Day_197 sits at offset 258, one past Day_196.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_197() As Char
            ''' <summary>
            ''' Day_198 is at offset 259, which is 61 + 198.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_198() As Char
            ''' <summary>
            ''' Day_199 takes offset 260, and 213 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_199() As Char
            ''' <summary>
            ''' Day_200 is at offset 261, so Day_1 through Day_200 fill offsets 62 to 261.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_200() As Char
            ''' <summary>
            ''' Day_201 is at offset 262, 166 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_201() As Char
            ''' <summary>
            ''' Day_202 sits at offset 263, one past Day_201.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_202() As Char
            ''' <summary>
            ''' Day_203 is at offset 264, which is 61 + 203.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_203() As Char
            ''' <summary>
            ''' Day_204 takes offset 265, and 208 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_204() As Char
            ''' <summary>
            ''' Day_205 is at offset 266, so Day_1 through Day_205 fill offsets 62 to 266.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_205() As Char
            ''' <summary>
            ''' Day_206 is at offset 267, 161 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_206() As Char
            ''' <summary>
            ''' Day_207 sits at offset 268, one past Day_206.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_207() As Char
            ''' <summary>
            ''' Day_208 is at offset 269, which is 61 + 208.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_208() As Char
            ''' <summary>
            ''' Day_209 takes offset 270, and 203 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_209() As Char
            ''' <summary>
            ''' Day_210 is at offset 271, so Day_1 through Day_210 fill offsets 62 to 271.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_210() As Char
            ''' <summary>
            ''' Day_211 is at offset 272, 156 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_211() As Char
            ''' <summary>
            ''' Day_212 sits at offset 273, one past Day_211.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_212() As Char
            ''' <summary>
            ''' Day_213 is at offset 274, which is 61 + 213.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_213() As Char
            ''' <summary>
            ''' Day_214 takes offset 275, and 198 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_214() As Char
            ''' <summary>
            ''' Day_215 is at offset 276, so Day_1 through Day_215 fill offsets 62 to 276.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_215() As Char
            ''' <summary>
            ''' Day_216 is at offset 277, 151 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_216() As Char
            ''' <summary>
            ''' Day_217 sits at offset 278, one past Day_216.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_217() As Char
            ''' <summary>
            ''' Day_218 is at offset 279, which is 61 + 218.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_218() As Char
            ''' <summary>
            ''' Day_219 takes offset 280, and 193 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_219() As Char
            ''' <summary>
            ''' Day_220 is at offset 281, so Day_1 through Day_220 fill offsets 62 to 281.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_220() As Char
            ''' <summary>
            ''' Day_221 is at offset 282, 146 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_221() As Char
            ''' <summary>
            ''' Day_222 sits at offset 283, one past Day_221.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_222() As Char
            ''' <summary>
            ''' Day_223 is at offset 284, which is 61 + 223.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_223() As Char
            ''' <summary>
            ''' Day_224 takes offset 285, and 188 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_224() As Char
            ''' <summary>
            ''' Day_225 is at offset 286, so Day_1 through Day_225 fill offsets 62 to 286.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_225() As Char
            ''' <summary>
            ''' Day_226 is at offset 287, 141 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_226() As Char
            ''' <summary>
            ''' Day_227 sits at offset 288, one past Day_226.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_227() As Char
            ''' <summary>
            ''' Day_228 is at offset 289, which is 61 + 228.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_228() As Char
            ''' <summary>
            ''' Day_229 takes offset 290, and 183 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_229() As Char
            ''' <summary>
            ''' Day_230 is at offset 291, so Day_1 through Day_230 fill offsets 62 to 291.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_230() As Char
            ''' <summary>
            ''' Day_231 is at offset 292, 136 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_231() As Char
            ''' <summary>
            ''' Day_232 sits at offset 293, one past Day_231.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_232() As Char
            ''' <summary>
            ''' Day_233 is at offset 294, which is 61 + 233.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_233() As Char
            ''' <summary>
            ''' Day_234 takes offset 295, and 178 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_234() As Char
            ''' <summary>
            ''' Day_235 is at offset 296, so Day_1 through Day_235 fill offsets 62 to 296.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_235() As Char
            ''' <summary>
            ''' Day_236 is at offset 297, 131 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_236() As Char
            ''' <summary>
            ''' Day_237 sits at offset 298, one past Day_236.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_237() As Char
            ''' <summary>
            ''' Day_238 is at offset 299, which is 61 + 238.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_238() As Char
            ''' <summary>
            ''' Day_239 takes offset 300, and 173 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_239() As Char
            ''' <summary>
            ''' Day_240 is at offset 301, so Day_1 through Day_240 fill offsets 62 to 301.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_240() As Char
            ''' <summary>
            ''' Day_241 is at offset 302, 126 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_241() As Char
            ''' <summary>
            ''' Day_242 sits at offset 303, one past Day_241.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_242() As Char
            ''' <summary>
            ''' Day_243 is at offset 304, which is 61 + 243.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_243() As Char
            ''' <summary>
            ''' Day_244 takes offset 305, and 168 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_244() As Char
            ''' <summary>
            ''' Day_245 is at offset 306, so Day_1 through Day_245 fill offsets 62 to 306.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_245() As Char
            ''' <summary>
            ''' Day_246 is at offset 307, 121 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_246() As Char
            ''' <summary>
            ''' Day_247 sits at offset 308, one past Day_246.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_247() As Char
            ''' <summary>
            ''' Day_248 is at offset 309, which is 61 + 248.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_248() As Char
            ''' <summary>
            ''' Day_249 takes offset 310, and 163 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_249() As Char
            ''' <summary>
            ''' Day_250 is at offset 311, so Day_1 through Day_250 fill offsets 62 to 311.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_250() As Char
            ''' <summary>
            ''' Day_251 is at offset 312, 116 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_251() As Char
            ''' <summary>
            ''' Day_252 sits at offset 313, one past Day_251.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_252() As Char
            ''' <summary>
            ''' Day_253 is at offset 314, which is 61 + 253.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_253() As Char
            ''' <summary>
            ''' Day_254 takes offset 315, and 158 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_254() As Char
            ''' <summary>
            ''' Day_255 is at offset 316, so Day_1 through Day_255 fill offsets 62 to 316.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_255() As Char
            ''' <summary>
            ''' Day_256 is at offset 317, 111 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_256() As Char
            ''' <summary>
            ''' Day_257 sits at offset 318, one past Day_256.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_257() As Char
            ''' <summary>
            ''' Day_258 is at offset 319, which is 61 + 258.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_258() As Char
            ''' <summary>
            ''' Day_259 takes offset 320, and 153 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_259() As Char
            ''' <summary>
            ''' Day_260 is at offset 321, so Day_1 through Day_260 fill offsets 62 to 321.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_260() As Char
            ''' <summary>
            ''' Day_261 is at offset 322, 106 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_261() As Char
            ''' <summary>
            ''' Day_262 sits at offset 323, one past Day_261.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_262() As Char
            ''' <summary>
            ''' Day_263 is at offset 324, which is 61 + 263.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_263() As Char
            ''' <summary>
            ''' Day_264 takes offset 325, and 148 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_264() As Char
            ''' <summary>
            ''' Day_265 is at offset 326, so Day_1 through Day_265 fill offsets 62 to 326.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_265() As Char
            ''' <summary>
            ''' Day_266 is at offset 327, 101 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_266() As Char
            ''' <summary>
            ''' Day_267 sits at offset 328, one past Day_266.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_267() As Char
            ''' <summary>
            ''' Day_268 is at offset 329, which is 61 + 268.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_268() As Char
            ''' <summary>
            ''' Day_269 takes offset 330, and 143 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_269() As Char
            ''' <summary>
            ''' Day_270 is at offset 331, so Day_1 through Day_270 fill offsets 62 to 331.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_270() As Char
            ''' <summary>
            ''' Day_271 is at offset 332, 96 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_271() As Char
            ''' <summary>
            ''' Day_272 sits at offset 333, one past Day_271.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_272() As Char
            ''' <summary>
            ''' Day_273 is at offset 334, which is 61 + 273.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_273() As Char
            ''' <summary>
            ''' Day_274 takes offset 335, and 138 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_274() As Char
            ''' <summary>
            ''' Day_275 is at offset 336, so Day_1 through Day_275 fill offsets 62 to 336.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_275() As Char
            ''' <summary>
            ''' Day_276 is at offset 337, 91 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_276() As Char
            ''' <summary>
            ''' Day_277 sits at offset 338, one past Day_276.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_277() As Char
            ''' <summary>
            ''' Day_278 is at offset 339, which is 61 + 278.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_278() As Char
            ''' <summary>
            ''' Day_279 takes offset 340, and 133 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_279() As Char
            ''' <summary>
            ''' Day_280 is at offset 341, so Day_1 through Day_280 fill offsets 62 to 341.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_280() As Char
            ''' <summary>
            ''' Day_281 is at offset 342, 86 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_281() As Char
            ''' <summary>
            ''' Day_282 sits at offset 343, one past Day_281.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_282() As Char
            ''' <summary>
            ''' Day_283 is at offset 344, which is 61 + 283.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_283() As Char
            ''' <summary>
            ''' Day_284 takes offset 345, and 128 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_284() As Char
            ''' <summary>
            ''' Day_285 is at offset 346, so Day_1 through Day_285 fill offsets 62 to 346.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_285() As Char
            ''' <summary>
            ''' Day_286 is at offset 347, 81 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_286() As Char
            ''' <summary>
            ''' Day_287 sits at offset 348, one past Day_286.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_287() As Char
            ''' <summary>
            ''' Day_288 is at offset 349, which is 61 + 288.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_288() As Char
            ''' <summary>
            ''' Day_289 takes offset 350, and 123 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_289() As Char
            ''' <summary>
            ''' Day_290 is at offset 351, so Day_1 through Day_290 fill offsets 62 to 351.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_290() As Char
            ''' <summary>
            ''' Day_291 is at offset 352, 76 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_291() As Char
            ''' <summary>
            ''' Day_292 sits at offset 353, one past Day_291.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_292() As Char
            ''' <summary>
            ''' Day_293 is at offset 354, which is 61 + 293.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_293() As Char
            ''' <summary>
            ''' Day_294 takes offset 355, and 118 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_294() As Char
            ''' <summary>
            ''' Day_295 is at offset 356, so Day_1 through Day_295 fill offsets 62 to 356.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_295() As Char
            ''' <summary>
            ''' Day_296 is at offset 357, 71 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_296() As Char
            ''' <summary>
            ''' Day_297 sits at offset 358, one past Day_296.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_297() As Char
            ''' <summary>
            ''' Day_298 is at offset 359, which is 61 + 298.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_298() As Char
            ''' <summary>
            ''' Day_299 takes offset 360, and 113 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_299() As Char
            ''' <summary>
            ''' Day_300 is at offset 361, so Day_1 through Day_300 fill offsets 62 to 361.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_300() As Char
            ''' <summary>
            ''' Day_301 is at offset 362, 66 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_301() As Char
            ''' <summary>
            ''' Day_302 sits at offset 363, one past Day_301.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_302() As Char
            ''' <summary>
            ''' Day_303 is at offset 364, which is 61 + 303.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_303() As Char
            ''' <summary>
            ''' Day_304 takes offset 365, and 108 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_304() As Char
            ''' <summary>
            ''' Day_305 is at offset 366, so Day_1 through Day_305 fill offsets 62 to 366.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_305() As Char
            ''' <summary>
            ''' Day_306 is at offset 367, 61 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_306() As Char
            ''' <summary>
            ''' Day_307 sits at offset 368, one past Day_306.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_307() As Char
            ''' <summary>
            ''' Day_308 is at offset 369, which is 61 + 308.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_308() As Char
            ''' <summary>
            ''' Day_309 takes offset 370, and 103 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_309() As Char
            ''' <summary>
            ''' Day_310 is at offset 371, so Day_1 through Day_310 fill offsets 62 to 371.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_310() As Char
            ''' <summary>
            ''' Day_311 is at offset 372, 56 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_311() As Char
            ''' <summary>
            ''' Day_312 sits at offset 373, one past Day_311.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_312() As Char
            ''' <summary>
            ''' Day_313 is at offset 374, which is 61 + 313.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_313() As Char
            ''' <summary>
            ''' Day_314 takes offset 375, and 98 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_314() As Char
            ''' <summary>
            ''' Day_315 is at offset 376, so Day_1 through Day_315 fill offsets 62 to 376.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_315() As Char
            ''' <summary>
            ''' Day_316 is at offset 377, 51 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_316() As Char
            ''' <summary>
            ''' Day_317 sits at offset 378, one past Day_316.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_317() As Char
            ''' <summary>
            ''' Day_318 is at offset 379, which is 61 + 318.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_318() As Char
            ''' <summary>
            ''' Day_319 takes offset 380, and 93 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_319() As Char
            ''' <summary>
            ''' Day_320 is at offset 381, so Day_1 through Day_320 fill offsets 62 to 381.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_320() As Char
            ''' <summary>
            ''' Day_321 is at offset 382, 46 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_321() As Char
            ''' <summary>
            ''' Day_322 sits at offset 383, one past Day_321.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_322() As Char
            ''' <summary>
            ''' Day_323 is at offset 384, which is 61 + 323.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_323() As Char
            ''' <summary>
            ''' Day_324 takes offset 385, and 88 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_324() As Char
            ''' <summary>
            ''' Day_325 is at offset 386, so Day_1 through Day_325 fill offsets 62 to 386.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_325() As Char
            ''' <summary>
            ''' Day_326 is at offset 387, 41 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_326() As Char
            ''' <summary>
            ''' Day_327 sits at offset 388, one past Day_326.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_327() As Char
            ''' <summary>
            ''' Day_328 is at offset 389, which is 61 + 328.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_328() As Char
            ''' <summary>
            ''' Day_329 takes offset 390, and 83 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_329() As Char
            ''' <summary>
            ''' Day_330 is at offset 391, so Day_1 through Day_330 fill offsets 62 to 391.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_330() As Char
            ''' <summary>
            ''' Day_331 is at offset 392, 36 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_331() As Char
            ''' <summary>
            ''' Day_332 sits at offset 393, one past Day_331.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_332() As Char
            ''' <summary>
            ''' Day_333 is at offset 394, which is 61 + 333.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_333() As Char
            ''' <summary>
            ''' Day_334 takes offset 395, and 78 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_334() As Char
            ''' <summary>
            ''' Day_335 is at offset 396, so Day_1 through Day_335 fill offsets 62 to 396.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_335() As Char
            ''' <summary>
            ''' Day_336 is at offset 397, 31 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_336() As Char
            ''' <summary>
            ''' Day_337 sits at offset 398, one past Day_336.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_337() As Char
            ''' <summary>
            ''' Day_338 is at offset 399, which is 61 + 338.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_338() As Char
            ''' <summary>
            ''' Day_339 takes offset 400, and 73 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_339() As Char
            ''' <summary>
            ''' Day_340 is at offset 401, so Day_1 through Day_340 fill offsets 62 to 401.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_340() As Char
            ''' <summary>
            ''' Day_341 is at offset 402, 26 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_341() As Char
            ''' <summary>
            ''' Day_342 sits at offset 403, one past Day_341.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_342() As Char
            ''' <summary>
            ''' Day_343 is at offset 404, which is 61 + 343.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_343() As Char
            ''' <summary>
            ''' Day_344 takes offset 405, and 68 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_344() As Char
            ''' <summary>
            ''' Day_345 is at offset 406, so Day_1 through Day_345 fill offsets 62 to 406.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_345() As Char
            ''' <summary>
            ''' Day_346 is at offset 407, 21 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_346() As Char
            ''' <summary>
            ''' Day_347 sits at offset 408, one past Day_346.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_347() As Char
            ''' <summary>
            ''' Day_348 is at offset 409, which is 61 + 348.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_348() As Char
            ''' <summary>
            ''' Day_349 takes offset 410, and 63 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_349() As Char
            ''' <summary>
            ''' Day_350 is at offset 411, so Day_1 through Day_350 fill offsets 62 to 411.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_350() As Char
            ''' <summary>
            ''' Day_351 is at offset 412, 16 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_351() As Char
            ''' <summary>
            ''' Day_352 sits at offset 413, one past Day_351.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_352() As Char
            ''' <summary>
            ''' Day_353 is at offset 414, which is 61 + 353.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_353() As Char
            ''' <summary>
            ''' Day_354 takes offset 415, and 58 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_354() As Char
            ''' <summary>
            ''' Day_355 is at offset 416, so Day_1 through Day_355 fill offsets 62 to 416.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_355() As Char
            ''' <summary>
            ''' Day_356 is at offset 417, 11 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_356() As Char
            ''' <summary>
            ''' Day_357 sits at offset 418, one past Day_356.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_357() As Char
            ''' <summary>
            ''' Day_358 is at offset 419, which is 61 + 358.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_358() As Char
            ''' <summary>
            ''' Day_359 takes offset 420, and 53 characters of the record follow it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_359() As Char
            ''' <summary>
            ''' Day_360 is at offset 421, so Day_1 through Day_360 fill offsets 62 to 421.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_360() As Char
            ''' <summary>
            ''' Day_361 is at offset 422, 6 positions before StartDate at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_361() As Char
            ''' <summary>
            ''' Day_362 sits at offset 423, one past Day_361.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_362() As Char
            ''' <summary>
            ''' Day_363 is at offset 424, which is 61 + 363, and 49 characters of the record follow
            ''' it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_363() As Char
            ''' <summary>
            ''' Day_364 is at offset 425. Only Day_365 and Day_366 lie between it and StartDate at
            ''' 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_364() As Char
            ''' <summary>
            ''' Day_365 sits at offset 426, which is 61 + 365.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_365() As Char
            ''' <summary>
            ''' Day_366 sits at offset 427 and is the last flag. With 366 slots, a leap year has a
            ''' place for every day. The date fields begin directly after this flag, at 428.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=1)> _
            Friend Day_366() As Char
            ''' <summary>
            ''' StartDate is four characters, at offsets 428 to 431. This structure fixes only the
            ''' width; reading the value as a date depends on how these characters are decoded.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=4)> _
            Friend StartDate() As Char
            ''' <summary>
            ''' EndDate is four characters, at offsets 432 to 435, the same width as StartDate.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=4)> _
            Friend EndDate() As Char
            ''' <summary>
            ''' Rfu is 26 characters, at offsets 436 to 461. Its width is what puts AuditId at 462,
            ''' so narrowing or widening it shifts all three audit fields that follow.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=26)> _
            Friend Rfu() As Char
            ''' <summary>
            ''' AuditId takes offsets 462 to 465.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=4)> _
            Friend AuditId() As Char
            ''' <summary>
            ''' AuditDate takes offsets 466 to 469. It has the same four-character width as
            ''' StartDate and EndDate.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=4)> _
            Friend AuditDate() As Char
            ''' <summary>
            ''' AuditTime takes offsets 470 to 473 and ends the record. The total checks out as 62
            ''' leading characters, 366 flags, 8 for the two dates, 26 for Rfu and 12 for the audit
            ''' stamps, making 474.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, _
                                               sizeconst:=4)> _
            Friend AuditTime() As Char
        End Structure

    End Structure

End Class
