#If Not FRAMEWORK Then
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure D_CALENDAR
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' This private structure is the fixed-width image of one calendar record. Every field
            ''' is a Char array whose width comes from SizeConst, and the fields sit one after
            ''' another in declaration order with no separators. The widths declared here add up to
            ''' 513 characters: 81 for DiNo through MonthsPerYear, 366 for the day flags, and 66 for
            ''' StartDate through AuditTime. Inserting, removing, moving or resizing any field
            ''' shifts every field after it, so the order and widths must match the stored record
            ''' character for character. SizeConst counts characters, not bytes. The byte width of
            ''' each character follows the structure's marshaling character set, which is one byte
            ''' under the default ANSI setting. A new QDBIStruct has every array set to Nothing
            ''' until something fills it. Because the structure is Private and its fields are
            ''' Friend, only code inside D_CALENDAR can reach these fields. DiNo is the first field,
            ''' three characters at positions 0 to 2, counting from 0.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend DiNo() As Char
            ''' <summary>
            ''' YrNo takes four characters at positions 3 to 6, directly after the three characters
            ''' of DiNo.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend YrNo() As Char
            ''' <summary>
            ''' Calendar takes four characters at 7 to 10. Together with DiNo and YrNo, it fills the
            ''' first 11 characters of the record before Name begins at 11.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Calendar() As Char
            ''' <summary>
            ''' Name takes 30 characters at positions 11 to 40. Text longer than 30 characters has
            ''' no room in the record. Changing this width moves every field from ContractFrom to
            ''' AuditTime.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Name() As Char
            ''' <summary>
            ''' ContractFrom takes eight characters at 41 to 48, and ContractTo takes 49 to 56.
            ''' Whatever date form these fields use has to fit in eight characters, because the next
            ''' field starts right after.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ContractFrom() As Char
            ''' <summary>
            ''' Reading ContractTo out of a raw record string means record.Substring(49, 8).
            ''' ContractFrom ends at 48 and ContractTo starts at 49 with nothing between them, so
            ''' record.Substring(41, 16) returns both values joined end to end, and a reader has to
            ''' split that text after its eighth character to separate them. WorkDays begins at 57,
            ''' the character right after ContractTo's last.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ContractTo() As Char
            ''' <summary>
            ''' WorkDays, HoursPerDay and MonthsPerYear are stored as eight characters of text, not
            ''' as numeric fields. They sit at 57 to 64, 65 to 72 and 73 to 80. Any arithmetic on
            ''' them needs a parse first, and a value whose text runs past eight characters has no
            ''' room in the record. MonthsPerYear ends at 80, which is why Day_1 starts at 81.
            ''' Widening any of these three fields moves all 366 day flags.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend WorkDays() As Char
            ''' <summary>
            ''' HoursPerDay is eight characters of text at 65 to 72. Any fractional part has to fit
            ''' within those eight characters along with the whole part.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend HoursPerDay() As Char
            ''' <summary>
            ''' MonthsPerYear is eight characters of text at 73 to 80. It is the last field before
            ''' the day flags begin.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend MonthsPerYear() As Char
            ''' <summary>
            ''' Day_1 through Day_366 are 366 separate one-character fields, not one 366-character
            ''' array. Each day therefore sits at its own fixed position: Day_n starts at character
            ''' 80 + n. For example, Day_1 is at 81, Day_2 at 82, Day_100 at 180 and Day_366 at 446.
            ''' Code that reads or writes the flags has to name each field, or work from those
            ''' offsets, because there is no single array to index. Each flag is exactly one
            ''' character wide, so a day can hold only a one-character value. Giving any Day field a
            ''' width other than 1 would move every later day and everything after the flags.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_1() As Char
            ''' <summary>
            ''' The flags are declared back to back and each is one character, so the gap between
            ''' two flags always equals the difference of their day numbers: Day_2 at 82 and Day_10
            ''' at 90 are 8 characters apart. In the managed structure a flag is read as element 0
            ''' of its one-element array, as in Day_2(0). A field still left Nothing has no element
            ''' 0, so that read throws a NullReferenceException instead of returning a blank.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_6() As Char
            ''' <summary>
            ''' A run of consecutive flags maps to one contiguous slice of the record: k flags
            ''' starting at Day_a take record.Substring(80 + a, k). For Day_1 through Day_7 that is
            ''' record.Substring(81, 7), covering positions 81 to 87, with Day_7 the last of the run
            ''' at 87.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_9() As Char
            ''' <summary>
            ''' The number of digits in a field name has no effect on the layout. Day_9 at 89 and
            ''' Day_10 at 90 are both one character wide, so the 80 + n rule holds unchanged when
            ''' the names go from one digit to two, and again later at Day_100.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_30() As Char
            ''' <summary>
            ''' Day_31 sits at 111, so the first 31 flags fill positions 81 to 111 and Day_32 starts
            ''' at 112. The slice for that run is record.Substring(81, 31), and its length equals
            ''' the number of flags because each one contributes exactly one character.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_31() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_32() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_33() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_34() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_35() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_36() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_37() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_38() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_39() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_40() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_41() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_42() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_43() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_44() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_45() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_46() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_47() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_48() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_49() As Char
            ''' <summary>
            ''' Day_50 sits at 130. The rule also runs backwards: a character at position p, for any
            ''' p from 81 to 446, belongs to Day_(p − 80). Position 130 maps to Day_50, and position
            ''' 250 maps to Day_170. Positions below 81 belong to the header fields and positions
            ''' above 446 belong to StartDate and the fields after it, so neither range names a
            ''' flag.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_50() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_51() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_52() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_53() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_54() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_55() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_56() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_57() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_58() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_59() As Char
            ''' <summary>
            ''' Under the default ANSI marshaling each character is one byte, so Day_60's character
            ''' offset of 140 is also its byte offset. If the structure were marshaled with two-byte
            ''' characters, every offset would double: Day_60 would start at byte 280, Day_1 at byte
            ''' 162, and the whole record would take 1026 bytes instead of 513.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_60() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_61() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_62() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_63() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_64() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_65() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_66() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_67() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_68() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_69() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_70() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_71() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_72() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_73() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_74() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_75() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_76() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_77() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_78() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_79() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_80() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_81() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_82() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_83() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_84() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_85() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_86() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_87() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_88() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_89() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_90() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_91() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_92() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_93() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_94() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_95() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_96() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_97() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_98() As Char
            ''' <summary>
            ''' Day_99 sits at 179, so Day_1 through Day_99 cover exactly 99 characters, from 81 to
            ''' 179. Taking the last position minus the first, plus one, gives that count: 179 − 81
            ''' + 1 = 99. Applying the same check to any run of flags shows whether a gap or an
            ''' overlap has entered the declarations.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_99() As Char
            ''' <summary>
            ''' Day_100 sits at character 180, which is 80 + 100. Checking the offsets against the
            ''' 80 + n rule here helps when reading a raw record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_100() As Char
            ''' <summary>
            ''' Day_101 sits at 181, one past Day_100 at 180. From here to Day_366 the names have
            ''' three digits, but the layout rule does not change, and each field still adds exactly
            ''' one character.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_101() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_102() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_103() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_104() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_105() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_106() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_107() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_108() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_109() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_110() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_111() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_112() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_113() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_114() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_115() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_116() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_117() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_118() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_119() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_120() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_121() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_122() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_123() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_124() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_125() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_126() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_127() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_128() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_129() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_130() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_131() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_132() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_133() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_134() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_135() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_136() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_137() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_138() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_139() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_140() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_141() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_142() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_143() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_144() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_145() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_146() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_147() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_148() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_149() As Char
            ''' <summary>
            ''' Day_150 sits at 230. The 150 flags declared up to this point occupy 81 to 230, and
            ''' 216 more follow, ending at 446. The sum 150 + 216 = 366 confirms that the number of
            ''' Day fields matches the span the layout reserves for them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_150() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_151() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_152() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_153() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_154() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_155() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_156() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_157() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_158() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_159() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_160() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_161() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_162() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_163() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_164() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_165() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_166() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_167() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_168() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_169() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_170() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_171() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_172() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_173() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_174() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_175() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_176() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_177() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_178() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_179() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_180() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_181() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_182() As Char
            ''' <summary>
            ''' Day_183 at 263 is the midpoint of the flag block. Day_1 through Day_183 take 81 to
            ''' 263, and Day_184 through Day_366 take 264 to 446, 183 characters each, so a reader
            ''' that splits the block into two halves cuts at record position 264.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_183() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_184() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_185() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_186() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_187() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_188() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_189() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_190() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_191() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_192() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_193() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_194() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_195() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_196() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_197() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_198() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_199() As Char
            ''' <summary>
            ''' Day_200 sits at character 280, which is 80 + 200.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_200() As Char
            ''' <summary>
            ''' To change a single flag inside a raw record held as a Char array, write only the
            ''' element at index 80 + n, which for Day_201 is index 281. A value longer than one
            ''' character written there would run into Day_202, because no field in this layout has
            ''' spare width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_201() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_202() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_203() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_204() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_205() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_206() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_207() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_208() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_209() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_210() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_211() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_212() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_213() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_214() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_215() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_216() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_217() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_218() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_219() As Char
            ''' <summary>
            ''' The whole flag block can be taken in one call as record.Substring(81, 366). Index i
            ''' of that slice, counting from 0, is Day_(i + 1). Day_220 is therefore index 219 in
            ''' the slice and position 300 in the full record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_220() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_221() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_222() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_223() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_224() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_225() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_226() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_227() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_228() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_229() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_230() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_231() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_232() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_233() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_234() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_235() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_236() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_237() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_238() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_239() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_240() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_241() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_242() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_243() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_244() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_245() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_246() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_247() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_248() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_249() As Char
            ''' <summary>
            ''' Day_250 sits at 330, since 80 + 250 = 330. From a record held as a string, its slice
            ''' is record.Substring(330, 1), or the single character record(330).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_250() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_251() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_252() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_253() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_254() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_255() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_256() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_257() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_258() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_259() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_260() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_261() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_262() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_263() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_264() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_265() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_266() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_267() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_268() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_269() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_270() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_271() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_272() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_273() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_274() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_275() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_276() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_277() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_278() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_279() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_280() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_281() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_282() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_283() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_284() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_285() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_286() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_287() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_288() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_289() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_290() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_291() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_292() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_293() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_294() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_295() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_296() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_297() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_298() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_299() As Char
            ''' <summary>
            ''' Day_300 sits at character 380, which is 80 + 300.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_300() As Char
            ''' <summary>
            ''' SizeConst fixes only the marshaled width. The managed Char array in Day_301, or in
            ''' any field here, can be assigned any length, so Day_301.Length may report 0 or 2 even
            ''' though its record slot is one character at 381. Code that needs a field's width has
            ''' to take it from the SizeConst in the declaration, not from the array it finds.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_301() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_302() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_303() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_304() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_305() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_306() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_307() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_308() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_309() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_310() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_311() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_312() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_313() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_314() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_315() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_316() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_317() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_318() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_319() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_320() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_321() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_322() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_323() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_324() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_325() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_326() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_327() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_328() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_329() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_330() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_331() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_332() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_333() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_334() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_335() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_336() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_337() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_338() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_339() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_340() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_341() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_342() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_343() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_344() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_345() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_346() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_347() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_348() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_349() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_350() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_351() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_352() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_353() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_354() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_355() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_356() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_357() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_358() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_359() As Char
            ''' <summary>
            ''' Day_360 sits at 440. The six flags after it, Day_361 through Day_366, fill positions
            ''' 441 to 446, so the flag block closes six characters later.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_360() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_361() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_362() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_363() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_364() As Char
            ''' <summary>
            ''' Day_365 sits at 445, and only Day_366 follows it in the block. The Day_366 slot is
            ''' declared unconditionally, so every record carries 366 flag characters, and the
            ''' positions of StartDate and every later field stay fixed.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_365() As Char
            ''' <summary>
            ''' Day_366 is the last flag, at character 446. Having 366 slots gives room for every
            ''' day of a leap year. StartDate begins immediately after, at 447.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Day_366() As Char
            ''' <summary>
            ''' StartDate takes eight characters at positions 447 to 454, directly after Day_366
            ''' ends at 446. EndDate follows at 455 to 462. This pair is separate from ContractFrom
            ''' and ContractTo at 41 to 56. The record stores both pairs, and nothing in this layout
            ''' ties one pair to the other.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend StartDate() As Char
            ''' <summary>
            ''' EndDate's start at 455 comes from the 81 header characters, then the 366 flags, then
            ''' the eight characters of StartDate: 81 + 366 + 8 = 455. Its slice is
            ''' record.Substring(455, 8), and Rfu begins right after it at 463.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend EndDate() As Char
            ''' <summary>
            ''' Rfu holds 26 characters at positions 463 to 488. Its width is what keeps the audit
            ''' fields at 489 to 512. Any new field taken out of this span must leave the total of
            ''' the span at 26, or every audit field shifts.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=26)> Friend Rfu() As Char
            ''' <summary>
            ''' AuditId takes 489 to 496, AuditDate takes 497 to 504, and AuditTime takes 505 to
            ''' 512. AuditTime's last character is position 512, the final character of the
            ''' 513-character record. A field added after AuditTime would lengthen the record beyond
            ''' 513.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId() As Char
            ''' <summary>
            ''' The three audit fields take 24 characters together, which is why they start at 489:
            ''' 513 − 24 = 489. AuditDate is the middle one of the three and is read from a raw
            ''' record as record.Substring(497, 8).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate() As Char
            ''' <summary>
            ''' The full width can be checked by summing the blocks: 81 header characters, 366 day
            ''' flags, 16 for StartDate and EndDate, 26 for Rfu and 24 for the audit fields, so 81 +
            ''' 366 + 16 + 26 + 24 = 513. AuditTime is read as record.Substring(505, 8), which ends
            ''' exactly at the record's last character. A record string shorter than 513 characters
            ''' makes that call throw an ArgumentOutOfRangeException.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime() As Char
        End Structure

    End Structure

End Class
#End If
