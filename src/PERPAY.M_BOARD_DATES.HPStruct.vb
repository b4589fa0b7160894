Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure M_BOARD_DATES
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' This occupies chars 0 and 1 of the HP string. The matching QDBIStruct field is 3
            ''' chars wide, so the two layouts differ in width from the very first field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MbdDiNo() As Char
            ''' <summary>
            ''' This occupies chars 2 and 3, so the first board date follows directly at char 4 with
            ''' no gap.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MbdYrNo() As Char

            ''' <summary>
            ''' Board date N starts at char 4 + 4×(N−1), counting from zero. For example, _1 starts
            ''' at 4, _2 at 8 and _50 at 200.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_1() As Char
            ''' <summary>
            ''' Each date is 4 chars, so date N spans 4N to 4N+3. For example, this field spans 8 to
            ''' 11 and _25 spans 100 to 103.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_30() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_31() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_32() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_33() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_34() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_35() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_36() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_37() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_38() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_39() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_40() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_41() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_42() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_43() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_44() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_45() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_46() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_47() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_48() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_49() As Char
            ''' <summary>
            ''' This is the last board date, at chars 200 to 203. The audit id starts immediately
            ''' after it, at 204.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdBoardDate_50() As Char

            ''' <summary>
            ''' The audit fields follow the last date: the id starts at char 204, the date at 208
            ''' and the time at 212, ending at 216.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdAuditId() As Char
            ''' <summary>
            ''' This spans chars 208 to 211, between the audit id and the audit time.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdAuditDate() As Char
            ''' <summary>
            ''' This is the last field, at chars 212 to 215. Widening or inserting any earlier field
            ''' shifts it and every offset after the changed field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdAuditTime() As Char
        End Structure

        ''' <summary>
        ''' Parses one stored record, in the layout named by DataFormatString, into a new
        ''' M_BOARD_DATES. Me is neither read nor changed, so the result comes only from str. Any
        ''' conversion failure is shown in a message box and then raised again as
        ''' ApplicationException.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As M_BOARD_DATES
            ' Both the struct-level FromString and the converters run inside this Try. A failure
            ' while parsing the layout is therefore reported twice: the inner method shows its own
            ' message box and throws an ApplicationException, and this Catch shows a second box
            ' and wraps that exception again.
            Try
                ' A fresh record is built on each call, so the caller's own instance is never
                ' altered.
                Dim objReturn As New M_BOARD_DATES(Nothing)
                ' The tag is matched ignoring case and surrounding spaces, so " qdbi " selects
                ' QDBI. Any other value, blank included, selects the HP layout, and unknown tags
                ' are not rejected.
                Dim TrimmedString As String = Trim(UCase(DataFormatString))

                ' The tag decides both the struct used to cut up str and the converters applied to
                ' its fields. Parsing a record under the wrong tag misaligns every field, because
                ' QDBIStruct fields are 3, 4 and 8 characters wide while HPStruct fields are 2, 2
                ' and 4.
                If TrimmedString = "QDBI" Then
                    ' The parsed layout is stored back into sQDBIInt before its fields are read,
                    ' so that field keeps the last QDBI record parsed. The struct-level FromString
                    ' pads a short str with spaces to the record size of 431. For example, a
                    ' 400-character str gets 31 trailing spaces, which blanks the audit id, audit
                    ' date and audit time and the last seven characters of board date 50. A str
                    ' longer than 431 characters is read only up to its first 431 characters.
                    sQDBIInt = sQDBIInt.FromString(str)
                    'Structure PERPAY.M_BOARD_DATES 
                    objReturn.MbdDiNo = QSSHPNET.DeflateString(sQDBIInt.MbdDiNo, 2, "0", True)
                    ' The year uses its own QDBI converter here, while the HP branch passes its
                    ' year through the plain string converter.
                    objReturn.MbdYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.MbdYrNo, "XX")
                    ' QDBI dates go through HPUnsignedNumToVBDate and HP dates through
                    ' COMPToVBDate; the two converters are not interchangeable. Field _N lands in
                    ' index N−1, so _1 goes to 0 and _50 to 49.
                    objReturn.MbdBoardDate(0) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_1)
                    objReturn.MbdBoardDate(1) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_2)
                    objReturn.MbdBoardDate(2) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_3)
                    objReturn.MbdBoardDate(3) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_4)
                    objReturn.MbdBoardDate(4) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_5)
                    objReturn.MbdBoardDate(5) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_6)
                    objReturn.MbdBoardDate(6) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_7)
                    objReturn.MbdBoardDate(7) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_8)
                    objReturn.MbdBoardDate(8) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_9)
                    objReturn.MbdBoardDate(9) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_10)
                    objReturn.MbdBoardDate(10) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_11)
                    objReturn.MbdBoardDate(11) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_12)
                    objReturn.MbdBoardDate(12) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_13)
                    objReturn.MbdBoardDate(13) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_14)
                    objReturn.MbdBoardDate(14) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_15)
                    objReturn.MbdBoardDate(15) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_16)
                    objReturn.MbdBoardDate(16) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_17)
                    objReturn.MbdBoardDate(17) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_18)
                    objReturn.MbdBoardDate(18) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_19)
                    objReturn.MbdBoardDate(19) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_20)
                    objReturn.MbdBoardDate(20) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_21)
                    objReturn.MbdBoardDate(21) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_22)
                    objReturn.MbdBoardDate(22) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_23)
                    objReturn.MbdBoardDate(23) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_24)
                    objReturn.MbdBoardDate(24) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_25)
                    objReturn.MbdBoardDate(25) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_26)
                    objReturn.MbdBoardDate(26) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_27)
                    objReturn.MbdBoardDate(27) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_28)
                    objReturn.MbdBoardDate(28) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_29)
                    objReturn.MbdBoardDate(29) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_30)
                    objReturn.MbdBoardDate(30) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_31)
                    objReturn.MbdBoardDate(31) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_32)
                    objReturn.MbdBoardDate(32) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_33)
                    objReturn.MbdBoardDate(33) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_34)
                    objReturn.MbdBoardDate(34) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_35)
                    objReturn.MbdBoardDate(35) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_36)
                    objReturn.MbdBoardDate(36) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_37)
                    objReturn.MbdBoardDate(37) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_38)
                    objReturn.MbdBoardDate(38) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_39)
                    objReturn.MbdBoardDate(39) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_40)
                    objReturn.MbdBoardDate(40) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_41)
                    objReturn.MbdBoardDate(41) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_42)
                    objReturn.MbdBoardDate(42) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_43)
                    objReturn.MbdBoardDate(43) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_44)
                    objReturn.MbdBoardDate(44) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_45)
                    objReturn.MbdBoardDate(45) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_46)
                    objReturn.MbdBoardDate(46) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_47)
                    objReturn.MbdBoardDate(47) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_48)
                    objReturn.MbdBoardDate(48) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_49)
                    ' In the QDBI string, board date 50 occupies chars 399 to 406: date N starts
                    ' at 7 + 8×(N−1), after the 3-char and 4-char prefix fields.
                    objReturn.MbdBoardDate(49) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdBoardDate_50)
                    ' Across the two branches, this audit id call is the only conversion that is
                    ' the same for the same field: HPStrToVBStr on MbdAuditId.
                    objReturn.MbdAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.MbdAuditId)
                    ' The audit date uses the same converter as the 50 board dates, so every date
                    ' in a QDBI record is decoded one way.
                    objReturn.MbdAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MbdAuditDate)
                    ' CInt rounds a fractional value to the nearest even integer, so 2.5 becomes
                    ' 2. It throws if the value is not numeric or falls outside the Integer range,
                    ' and that error reaches the Catch below.
                    objReturn.MbdAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.MbdAuditTime, 0))
                Else
                    ' This branch is reached for every tag other than QDBI.
                    sHPInt = sHPInt.FromString(str)
                    'Structure PERPAY.M_BOARD_DATES 
                    objReturn.MbdDiNo = QSSHPNET.HPStrToVBStr(sHPInt.MbdDiNo)
                    ' The HP year is passed through the plain string converter, the same one used
                    ' for the district number above it, with no year-specific handling.
                    objReturn.MbdYrNo = QSSHPNET.HPStrToVBStr(sHPInt.MbdYrNo)
                    ' The index mapping matches the QDBI branch: field _N goes to index N−1.
                    objReturn.MbdBoardDate(0) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_1)
                    ' Board date 2 is read from chars 8 to 11 of the HP string and lands in index
                    ' 1.
                    objReturn.MbdBoardDate(1) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_2)
                    objReturn.MbdBoardDate(2) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_3)
                    objReturn.MbdBoardDate(3) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_4)
                    objReturn.MbdBoardDate(4) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_5)
                    objReturn.MbdBoardDate(5) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_6)
                    objReturn.MbdBoardDate(6) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_7)
                    objReturn.MbdBoardDate(7) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_8)
                    objReturn.MbdBoardDate(8) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_9)
                    objReturn.MbdBoardDate(9) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_10)
                    objReturn.MbdBoardDate(10) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_11)
                    objReturn.MbdBoardDate(11) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_12)
                    objReturn.MbdBoardDate(12) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_13)
                    objReturn.MbdBoardDate(13) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_14)
                    objReturn.MbdBoardDate(14) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_15)
                    objReturn.MbdBoardDate(15) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_16)
                    objReturn.MbdBoardDate(16) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_17)
                    objReturn.MbdBoardDate(17) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_18)
                    objReturn.MbdBoardDate(18) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_19)
                    objReturn.MbdBoardDate(19) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_20)
                    objReturn.MbdBoardDate(20) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_21)
                    objReturn.MbdBoardDate(21) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_22)
                    objReturn.MbdBoardDate(22) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_23)
                    objReturn.MbdBoardDate(23) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_24)
                    objReturn.MbdBoardDate(24) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_25)
                    objReturn.MbdBoardDate(25) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_26)
                    objReturn.MbdBoardDate(26) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_27)
                    objReturn.MbdBoardDate(27) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_28)
                    objReturn.MbdBoardDate(28) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_29)
                    objReturn.MbdBoardDate(29) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_30)
                    objReturn.MbdBoardDate(30) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_31)
                    objReturn.MbdBoardDate(31) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_32)
                    objReturn.MbdBoardDate(32) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_33)
                    objReturn.MbdBoardDate(33) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_34)
                    objReturn.MbdBoardDate(34) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_35)
                    objReturn.MbdBoardDate(35) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_36)
                    objReturn.MbdBoardDate(36) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_37)
                    objReturn.MbdBoardDate(37) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_38)
                    objReturn.MbdBoardDate(38) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_39)
                    objReturn.MbdBoardDate(39) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_40)
                    objReturn.MbdBoardDate(40) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_41)
                    objReturn.MbdBoardDate(41) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_42)
                    objReturn.MbdBoardDate(42) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_43)
                    objReturn.MbdBoardDate(43) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_44)
                    objReturn.MbdBoardDate(44) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_45)
                    objReturn.MbdBoardDate(45) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_46)
                    objReturn.MbdBoardDate(46) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_47)
                    objReturn.MbdBoardDate(47) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_48)
                    objReturn.MbdBoardDate(48) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_49)
                    ' Board date 50, at chars 200 to 203, fills index 49, the last slot filled by
                    ' either branch.
                    objReturn.MbdBoardDate(49) = QSSHPNET.COMPToVBDate(sHPInt.MbdBoardDate_50)
                    ' The audit id text goes through the same converter in both layouts; only its
                    ' source width differs, 4 chars here against 8 in QDBI.
                    objReturn.MbdAuditId = QSSHPNET.HPStrToVBStr(sHPInt.MbdAuditId)
                    ' In the HP layout, the audit date is decoded with the same converter as the
                    ' board dates, just as the QDBI branch uses a single date converter for all
                    ' its dates.
                    objReturn.MbdAuditDate = QSSHPNET.COMPToVBDate(sHPInt.MbdAuditDate)
                    ' The same CInt rounding and range rule applies here as in the QDBI branch.
                    objReturn.MbdAuditTime = CInt(QSSHPNET.COMPToVar(sHPInt.MbdAuditTime, 0))
                End If
                ' This is reached only after all 55 assignments succeed: 2 prefix fields, 50 dates
                ' and 3 audit fields. If any conversion throws, no partly filled record is
                ' returned.
                Return objReturn
            Catch ex As Exception
                ' The box is shown before the throw, so the user sees it even when a caller
                ' catches the exception. The message and stack trace are copied into its text.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_BOARD_DATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                ' The original exception is not kept as InnerException. Callers get its message
                ' and stack trace only as text, wrapped in an ApplicationException.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_BOARD_DATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The text comes from Me's fields, and AsString chooses the output layout from the
            ' same format tag that FromString matches.
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a boxed copy of the new record while Me stays unchanged, so callers must use the
        ''' returned value.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' Any parse or conversion error reaches the caller as the ApplicationException from
            ' FromString, after its message box has been shown.
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure

End Class
