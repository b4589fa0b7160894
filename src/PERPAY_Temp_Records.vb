' Converts one fixed-width record between its raw text form and the fields of D_PC_ASN_DETAIL, for
' either of two source layouts. FromString picks the layout from a format string and parses the
' text into the matching intermediate record (sQDBIInt or sHPInt). It then passes each raw field
' through a type-specific helper into a new D_PC_ASN_DETAIL. HPStruct lays a record out as
' fixed-length Char arrays whose marshaled widths set each field's position, and its AsString
' turns such a record back into text by marshaling it to unmanaged memory. ObjectToString and
' StringToObject expose both directions through IMasterfileRetriever, so generic callers need only
' a string and a format name.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices
Partial Public Class PERPAY


    Partial Public Structure D_PC_ASN_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ' EodHdHoursDay (declared with the other fields)            ' Comp-3          2            131
        '                                                    Total bytes       244

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Each field is a Char array marshaled inline at its SizeConst length, so declaration
            ''' order fixes the byte layout. The trailing comments give the source type, byte width
            ''' and 1-based start offset: EodSsn starts at 4 because EodDistNo takes bytes 1-2 and
            ''' EodSsn0 takes byte 3. Reordering or resizing any field shifts every field after it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodDistNo As Char()                 ' Char            2              1
            ''' <summary>
            ''' A one-byte numeric kept apart from the nine-byte EodSsn that follows it; the HP
            ''' branch of FromString converts the two separately, both with scale 0.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EodSsn0 As Char()                   ' Numeric         1              3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EodSsn As Char()                    ' Numeric         9              4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodYearNo As Char()                 ' Char            2             13
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodDiSsn As Char()                  ' Char            2             15
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EodSsn20 As Char()                  ' Numeric         1             17
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EodSsn2 As Char()                   ' Numeric         9             18
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodYear As Char()                   ' Char            2             27
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodSeqNo As Char()                  ' Char            2             29
            ''' <summary>
            ''' Comp-3 fields hold packed decimal, two digits per byte with the sign in the last
            ''' half-byte, so their bytes are not readable text and FromString decodes them through
            ''' the COMP helpers rather than as strings.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EodAuditDate As Char()              ' Comp-3          4             31
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EodAuditTime As Char()              ' Comp-3          4             35
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EodAuditId As Char()                ' Char            4             39
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodDetSeqNo As Char()               ' Char            2             43
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EodDateStart As Char()              ' Comp-3          4             45
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EodDateEnd As Char()                ' Comp-3          4             49
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodMonthsYear As Char()             ' Numeric         2             53
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EodDaysYear As Char()               ' Numeric         4             55
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodHoursDay As Char()               ' Numeric         2             59
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EodWorkWeek As Char()               ' Numeric         1             61
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EodAllowOverrideFlag As Char()      ' Char            1             62
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EodPercent As Char()                ' Comp-3          3             63
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodShiftWorked As Char()            ' Char            2             66
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EodRateHr As Char()                 ' Comp-3          4             68
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EodRateDa As Char()                 ' Comp-3          3             72
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EodPayRate As Char()                ' Comp-3          6             75
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EodPayAnnBonus As Char()            ' Comp-3          6             81
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EodPayAnnBase As Char()             ' Comp-3          6             87
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EodPaySchedule As Char()            ' Char            6             93
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EodEffDate As Char()                ' Comp-3          4             99
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EodUploadPayDate As Char()          ' Comp-3          4            103
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EodProjBase As Char()               ' Comp-3          6            107
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EodProjBonus As Char()              ' Comp-3          6            113
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EodPaidDaysBa As Char()             ' Comp-3          4            119
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EodPaidDaysAa As Char()             ' Comp-3          4            123
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EodPaidDaysTot As Char()            ' Comp-3          4            127
            ''' <summary>
            ''' The seven EodHdHoursDay_n fields are separate fixed arrays because each marshaled
            ''' field needs its own fixed width; FromString copies _1 through _7 into indexes 0
            ''' through 6 of the single EodHdHoursDay array.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodHdHoursDay_1 As Char()           ' Comp-3          2            131
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodHdHoursDay_2 As Char()           ' Comp-3          2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodHdHoursDay_3 As Char()           ' Comp-3          2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodHdHoursDay_4 As Char()           ' Comp-3          2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodHdHoursDay_5 As Char()           ' Comp-3          2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodHdHoursDay_6 As Char()           ' Comp-3          2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodHdHoursDay_7 As Char()           ' Comp-3          2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EodUseHrsDayFlag As Char()          ' Char            1            143
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EodFlagRfu As Char()                ' Char            1            144
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodPayrollEnd As Char()             ' Char            2            145
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EodPayrollEndUpdDate As Char()      ' Numeric         8            147
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EodOverlapDays As Char()            ' Numeric         2            155
            ''' <summary>
            ''' EodRfu is filled only by the HP branch of FromString; the QDBI branch leaves it as
            ''' the new structure had it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=88)> Friend EodRfu As Char()                   ' Char           88            157
            '                                                    Total bytes       244
            Friend Function AsString() As String
                ' Produces the record's raw text by copying the marshaled bytes of this structure
                ' into a managed buffer, in declaration order and at the SizeConst widths, then
                ' handing that buffer to ByteArrayToString.
                Try
                    Dim Length As Integer
                    Dim Buffer As Byte()
                    Dim VoucherPointer As IntPtr
                    ' Length is the unmanaged size of the structure, which is the sum of the field
                    ' widths plus any padding the layout adds; both the buffer and the allocation
                    ' use it, so the copy stays within bounds.
                    Length = Marshal.SizeOf(Me)
                    ReDim Buffer(Marshal.SizeOf(Me) - 1)
                    ' Unmanaged memory is needed because StructureToPtr writes only to a raw
                    ' pointer; the inner Try guarantees the block is freed even if marshaling or
                    ' copying throws.
                    VoucherPointer = Marshal.AllocHGlobal(Length)
                    Try
                        ' Writes each Char array into its fixed slot; the True argument asks the
                        ' marshaler to free any prior contents at the pointer first.
                        Marshal.StructureToPtr(Me, VoucherPointer, True)
                        Marshal.Copy(VoucherPointer, Buffer, 0, Length)
                    Finally
                        Marshal.FreeHGlobal(VoucherPointer)
                    End Try
                    ' Runs only after the buffer is filled and the unmanaged block is freed, so
                    ' the text is built from managed memory.
                    AsString = ByteArrayToString(Buffer)
                Catch ex As Exception
                    ' Any failure is shown in a blocking message box and then rethrown as an
                    ' ApplicationException whose message carries the original message and stack
                    ' trace as text, so callers must still handle the exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, vbOKOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Builds and returns a new D_PC_ASN_DETAIL from raw text instead of writing into this
        ''' instance. The parsed intermediate record is still stored in sQDBIInt or sHPInt, which
        ''' outlives the call.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_PC_ASN_DETAIL
            Try
                ' Starts from a structure built with Nothing, so any field a branch does not
                ' assign keeps whatever that constructor set.
                Dim obj As New D_PC_ASN_DETAIL(Nothing)
                ' The format test ignores case and surrounding spaces: " qdbi " becomes "QDBI" and
                ' takes the first branch, while any other value, including an empty string, takes
                ' the HP branch.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Parses the whole string into the QDBI intermediate record before any
                        ' field is converted, so a parse failure goes straight to the Catch below.
                        sQDBIInt = sQDBIInt.FromString(str)
                        obj.EodDistNo = DeflateString(sQDBIInt.EodDistNo, 2, "0", True)
                        ' Scale 0 reads the value as a whole number. The second argument of the
                        ' numeric helpers is the same per field in both branches: 2 for amounts
                        ' and day counts, 4 for EodPercent and EodRateDa. Keep the two branches
                        ' aligned when changing either one.
                        obj.EodSsn = HPUnsignedNumToVar(sQDBIInt.EodSsn, 0)
                        ' QDBI years go through their own converter with "XX" as its second
                        ' argument, whereas the HP branch copies the year text through
                        ' HPStrToVBStr unchanged.
                        obj.EodYearNo = QDBIYearToVBStr(sQDBIInt.EodYearNo, "XX")
                        obj.EodDiSsn = DeflateString(sQDBIInt.EodDistNo, 2, "0", True)
                        obj.EodSsn2 = HPUnsignedNumToVar(sQDBIInt.EodSsn, 0)
                        obj.EodYear = QDBIYearToVBStr(sQDBIInt.EodYearNo, "XX")
                        obj.EodSeqNo = HPStrToVBStr(sQDBIInt.EodSeqNo)
                        obj.EodAuditDate = HPUnsignedNumToVBDate(sQDBIInt.EodAuditDate)
                        obj.EodAuditTime = HPUnsignedNumToVar(sQDBIInt.EodAuditTime, 0)
                        obj.EodAuditId = HPStrToVBStr(sQDBIInt.EodAuditId)
                        obj.EodDetSeqNo = HPStrToVBStr(sQDBIInt.EodDetSeqNo)
                        obj.EodDateStart = HPUnsignedNumToVBDate(sQDBIInt.EodDateStart)
                        obj.EodDateEnd = HPUnsignedNumToVBDate(sQDBIInt.EodDateEnd)
                        obj.EodMonthsYear = QDBISignedNumToVar(sQDBIInt.EodMonthsYear, 2)
                        obj.EodDaysYear = QDBISignedNumToVar(sQDBIInt.EodDaysYear, 2)
                        obj.EodHoursDay = QDBISignedNumToVar(sQDBIInt.EodHoursDay, 2)
                        obj.EodWorkWeek = HPUnsignedNumToVar(sQDBIInt.EodWorkWeek, 0)
                        obj.EodAllowOverrideFlag = HPStrToVBStr(sQDBIInt.EodAllowOverrideFlag)
                        obj.EodPercent = QDBISignedNumToVar(sQDBIInt.EodPercent, 4)
                        obj.EodShiftWorked = HPStrToVBStr(sQDBIInt.EodShiftWorked)
                        obj.EodRateHr = QDBISignedNumToVar(sQDBIInt.EodRateHr, 2)
                        obj.EodRateDa = QDBISignedNumToVar(sQDBIInt.EodRateDa, 4)
                        obj.EodPayRate = QDBISignedNumToVar(sQDBIInt.EodPayRate, 2)
                        obj.EodPayAnnBonus = QDBISignedNumToVar(sQDBIInt.EodPayAnnBonus, 2)
                        obj.EodPayAnnBase = QDBISignedNumToVar(sQDBIInt.EodPayAnnBase, 2)
                        obj.EodPaySchedule = HPStrToVBStr(sQDBIInt.EodPaySchedule)
                        obj.EodEffDate = HPUnsignedNumToVBDate(sQDBIInt.EodEffDate)
                        obj.EodUploadPayDate = HPUnsignedNumToVBDate(sQDBIInt.EodUploadPayDate)
                        obj.EodProjBase = QDBISignedNumToVar(sQDBIInt.EodProjBase, 2)
                        obj.EodProjBonus = QDBISignedNumToVar(sQDBIInt.EodProjBonus, 2)
                        obj.EodPaidDaysBa = QDBISignedNumToVar(sQDBIInt.EodPaidDaysBa, 2)
                        obj.EodPaidDaysAa = QDBISignedNumToVar(sQDBIInt.EodPaidDaysAa, 2)
                        obj.EodPaidDaysTot = QDBISignedNumToVar(sQDBIInt.EodPaidDaysTot, 2)
                        ' The seven daily hour values land in indexes 0 to 6 of EodHdHoursDay, so
                        ' that array must already hold at least seven elements after the
                        ' constructor runs, or index 6 throws.
                        obj.EodHdHoursDay(0) = QDBISignedNumToVar(sQDBIInt.EodHdHoursDay_1, 2)
                        obj.EodHdHoursDay(1) = QDBISignedNumToVar(sQDBIInt.EodHdHoursDay_2, 2)
                        obj.EodHdHoursDay(2) = QDBISignedNumToVar(sQDBIInt.EodHdHoursDay_3, 2)
                        obj.EodHdHoursDay(3) = QDBISignedNumToVar(sQDBIInt.EodHdHoursDay_4, 2)
                        obj.EodHdHoursDay(4) = QDBISignedNumToVar(sQDBIInt.EodHdHoursDay_5, 2)
                        obj.EodHdHoursDay(5) = QDBISignedNumToVar(sQDBIInt.EodHdHoursDay_6, 2)
                        obj.EodHdHoursDay(6) = QDBISignedNumToVar(sQDBIInt.EodHdHoursDay_7, 2)
                        obj.EodUseHrsDayFlag = HPStrToVBStr(sQDBIInt.EodUseHrsDayFlag)
                        obj.EodFlagRfu = HPStrToVBStr(sQDBIInt.EodFlagRfu)
                        obj.EodPayrollEnd = HPStrToVBStr(sQDBIInt.EodPayrollEnd)
                        ' EodPayrollEndUpdDate is a plain numeric field in the HP layout, so both
                        ' branches read it with the unsigned-number date converter rather than a
                        ' COMP one.
                        obj.EodPayrollEndUpdDate = HPUnsignedNumToVBDate(sQDBIInt.EodPayrollEndUpdDate)
                        obj.EodOverlapDays = HPUnsignedNumToVar(sQDBIInt.EodOverlapDays, 0)
                    Case Else
                        ' The HP branch parses into sHPInt and maps every field, including
                        ' EodSsn0, EodSsn20 and EodRfu, which the QDBI branch does not assign.
                        sHPInt = sHPInt.FromString(str)
                        obj.EodDistNo = HPStrToVBStr(sHPInt.EodDistNo)
                        obj.EodSsn0 = HPUnsignedNumToVar(sHPInt.EodSsn0, 0)
                        obj.EodSsn = HPUnsignedNumToVar(sHPInt.EodSsn, 0)
                        obj.EodYearNo = HPStrToVBStr(sHPInt.EodYearNo)
                        obj.EodDiSsn = HPStrToVBStr(sHPInt.EodDiSsn)
                        obj.EodSsn20 = HPUnsignedNumToVar(sHPInt.EodSsn20, 0)
                        obj.EodSsn2 = HPUnsignedNumToVar(sHPInt.EodSsn2, 0)
                        obj.EodYear = HPStrToVBStr(sHPInt.EodYear)
                        obj.EodSeqNo = HPStrToVBStr(sHPInt.EodSeqNo)
                        ' Packed fields in the HP layout go through COMPToVBDate and COMPToVar.
                        ' For the same fields, the QDBI branch uses the HP unsigned-number and
                        ' QDBI signed-number helpers instead.
                        obj.EodAuditDate = COMPToVBDate(sHPInt.EodAuditDate)
                        obj.EodAuditTime = COMPToVar(sHPInt.EodAuditTime, 0)
                        obj.EodAuditId = HPStrToVBStr(sHPInt.EodAuditId)
                        obj.EodDetSeqNo = HPStrToVBStr(sHPInt.EodDetSeqNo)
                        obj.EodDateStart = COMPToVBDate(sHPInt.EodDateStart)
                        obj.EodDateEnd = COMPToVBDate(sHPInt.EodDateEnd)
                        obj.EodMonthsYear = COMPToVar(sHPInt.EodMonthsYear, 2)
                        obj.EodDaysYear = COMPToVar(sHPInt.EodDaysYear, 2)
                        obj.EodHoursDay = COMPToVar(sHPInt.EodHoursDay, 2)
                        obj.EodWorkWeek = HPUnsignedNumToVar(sHPInt.EodWorkWeek, 0)
                        obj.EodAllowOverrideFlag = HPStrToVBStr(sHPInt.EodAllowOverrideFlag)
                        ' COMP3ToVar takes two size arguments, and the second always matches the
                        ' scale used for the same field in the QDBI branch: 4 here and for
                        ' EodRateDa, 2 for EodRateHr and the amounts. Only the first argument
                        ' varies between fields: 3, 4 or 9.
                        obj.EodPercent = COMP3ToVar(sHPInt.EodPercent, 3, 4)
                        obj.EodShiftWorked = HPStrToVBStr(sHPInt.EodShiftWorked)
                        obj.EodRateHr = COMP3ToVar(sHPInt.EodRateHr, 4, 2)
                        obj.EodRateDa = COMP3ToVar(sHPInt.EodRateDa, 3, 4)
                        obj.EodPayRate = COMP3ToVar(sHPInt.EodPayRate, 9, 2)
                        obj.EodPayAnnBonus = COMP3ToVar(sHPInt.EodPayAnnBonus, 9, 2)
                        obj.EodPayAnnBase = COMP3ToVar(sHPInt.EodPayAnnBase, 9, 2)
                        obj.EodPaySchedule = HPStrToVBStr(sHPInt.EodPaySchedule)
                        obj.EodEffDate = COMPToVBDate(sHPInt.EodEffDate)
                        obj.EodUploadPayDate = COMPToVBDate(sHPInt.EodUploadPayDate)
                        obj.EodProjBase = COMP3ToVar(sHPInt.EodProjBase, 9, 2)
                        obj.EodProjBonus = COMP3ToVar(sHPInt.EodProjBonus, 9, 2)
                        obj.EodPaidDaysBa = COMPToVar(sHPInt.EodPaidDaysBa, 2)
                        obj.EodPaidDaysAa = COMPToVar(sHPInt.EodPaidDaysAa, 2)
                        obj.EodPaidDaysTot = COMPToVar(sHPInt.EodPaidDaysTot, 2)
                        obj.EodHdHoursDay(0) = COMPToVar(sHPInt.EodHdHoursDay_1, 2)
                        obj.EodHdHoursDay(1) = COMPToVar(sHPInt.EodHdHoursDay_2, 2)
                        obj.EodHdHoursDay(2) = COMPToVar(sHPInt.EodHdHoursDay_3, 2)
                        obj.EodHdHoursDay(3) = COMPToVar(sHPInt.EodHdHoursDay_4, 2)
                        obj.EodHdHoursDay(4) = COMPToVar(sHPInt.EodHdHoursDay_5, 2)
                        obj.EodHdHoursDay(5) = COMPToVar(sHPInt.EodHdHoursDay_6, 2)
                        obj.EodHdHoursDay(6) = COMPToVar(sHPInt.EodHdHoursDay_7, 2)
                        obj.EodUseHrsDayFlag = HPStrToVBStr(sHPInt.EodUseHrsDayFlag)
                        obj.EodFlagRfu = HPStrToVBStr(sHPInt.EodFlagRfu)
                        obj.EodPayrollEnd = HPStrToVBStr(sHPInt.EodPayrollEnd)
                        ' Like the QDBI branch, this date comes from a plain numeric field and not
                        ' a packed one, hence HPUnsignedNumToVBDate instead of COMPToVBDate.
                        obj.EodPayrollEndUpdDate = HPUnsignedNumToVBDate(sHPInt.EodPayrollEndUpdDate)
                        obj.EodOverlapDays = HPUnsignedNumToVar(sHPInt.EodOverlapDays, 0)
                        obj.EodRfu = HPStrToVBStr(sHPInt.EodRfu)
                End Select
                ' Returned by value, so the caller gets its own copy of the structure.
                Return obj
            Catch ex As Exception
                ' As in AsString, the error is shown in a message box and then rethrown, so a
                ' malformed string or layout mismatch still reaches the caller as an
                ' ApplicationException.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, vbOKOnly)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function


        ''' <summary>
        ''' The obj argument is not read. The text comes from this instance through the
        ''' format-taking AsString of D_PC_ASN_DETAIL, not the parameterless one on HPStruct.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed structure boxed as IMasterfileRetriever, and boxing copies it.
        ''' Callers must cast back to D_PC_ASN_DETAIL, and changes to the result do not affect this
        ''' instance.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure


End Class
