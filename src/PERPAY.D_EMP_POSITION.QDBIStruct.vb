' Converts one fixed-width employee-position record between a flat string and a structure of
' fixed-size character fields. The interop marshaler lays the fields out back to back in
' declaration order. AsString marshals the structure into a temporary unmanaged buffer, copies the
' bytes out and turns each byte into one character through ByteArrayToString. FromString goes the
' other way: it pads the text to the marshaled size, copies it to unmanaged memory as ANSI and has
' the marshaler build a new structure from those bytes. The methods share no state beyond the
' layout itself, so the field order and every SizeConst define the record format and must match
' whatever produced or will read the string.
Imports LorroZo.Classes
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.Databases.PERPAY.D_EMP_POSITION

Partial Public Class PERPAY
	Partial Public Structure D_EMP_POSITION
		Implements IMasterfileRetriever

		''' <summary>Populates object for serialization</summary>
		Partial Private Structure QDBIStruct
			''' <summary>
			''' Fields are written and read in declaration order with no separator, so a field's
			''' position in the serialized string is the sum of the widths above it: DiSsn takes
			''' positions 0 to 2 and Ssn takes 3 to 11. Inserting, removing or resizing any field
			''' shifts every later field and changes the record length.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiSsn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Year() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PositNo() As Char
			''' <summary>
			''' The three 8-character dates start at positions 22, 30 and 38. The code handles them
			''' only as text and does no date parsing or checking.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateStart() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateEnd() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AdvanceDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SalarySched() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RangeOrClass() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend [Step]() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AdvanceSched() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AdvanceRange() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AdvanceStep() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend MonthsYear() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend DaysYear() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend HoursDay() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ContractType() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PrimePosFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenefitsFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SchedEditFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend WorkWeek() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AllowOverrideFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FrozenPlacement() As Char
			''' <summary>
			''' Numeric-looking fields such as Percent are stored as characters, so any sign,
			''' decimal point or zero fill must already be in the text; nothing here converts them.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Percent() As Char
			''' <summary>
			''' Sixty-four one-character fields follow back to back, from BenMaskX_1 at position 97
			''' to BenMaskX_64 at position 160. Each one is a separate array and is set on its own.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_7() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_8() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_9() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_10() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_11() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_12() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_13() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_14() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_15() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_16() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_17() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_18() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_19() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_20() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_21() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_22() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_23() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_24() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_25() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_26() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_27() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_28() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_29() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_30() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_31() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_32() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_33() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_34() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_35() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_36() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_37() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_38() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_39() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_40() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_41() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_42() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_43() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_44() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_45() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_46() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_47() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_48() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_49() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_50() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_51() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_52() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_53() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_54() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_55() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_56() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_57() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_58() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_59() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_60() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_61() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_62() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_63() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX_64() As Char
			''' <summary>
			''' TotSeniorityHrs starts at position 161, right after the run of sixty-four mask
			''' characters.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TotSeniorityHrs() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ShiftWorked() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RateType() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PayrollBase() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend AnnualBase() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend AddtlPay() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BonusPct() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend PerDiem() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BenefitAmount() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend DegreePay() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend OtherBonus() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WorkCalendar() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend Component1Days() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend Component2Days() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PaySchedule() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LongRule() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DaysValidFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend Days() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PercentBonus() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PerDiemBonus() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EffDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UploadPayDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ProjAnnBase() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ProjAdditional() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ProjPercent() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ProjPerDiem() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ProjDegree() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ProjLongevity() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ProjOther() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend OverlapDays() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SeqNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ContractNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbtLocation() As Char
			''' <summary>
			''' JhPafComment is the widest field, 30 characters at positions 459 to 488. Text longer
			''' than that does not fit in the record.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend JhPafComment() As Char
			''' <summary>
			''' Seven one-character DowFlag fields fill positions 489 to 495, and Pp83AreaValid sits
			''' at 496, between them and the DowHrsDay fields.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_7() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Pp83AreaValid() As Char
			''' <summary>
			''' The seven DowHrsDay fields are 5 characters each and cover positions 497 to 531; for
			''' example, DowHrsDay_3 covers 507 to 511.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend DowHrsDay_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend DowHrsDay_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend DowHrsDay_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend DowHrsDay_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend DowHrsDay_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend DowHrsDay_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend DowHrsDay_7() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend JhPafAction() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend JhPafDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbtWorkCalendar() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend WorkCalendarFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AbtWorkCalendarFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PayrollEnd() As Char
			''' <summary>
			''' PayrollEndUpdDate is the last field, at positions 552 to 559, so the declared widths
			''' add up to 560 characters. That is the record length whenever each Char marshals to a
			''' single byte, which the padding in FromString relies on.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PayrollEndUpdDate() As Char

			''' <summary>Provides way to populate values via string (serialization)</summary>
			''' <returns>Values as string</returns>
			Friend Function AsString() As String
				' The outer Try only reports failures. The inner Try makes sure the unmanaged
				' buffer is released whether marshaling succeeds or throws.
				Try
					' Marshal.SizeOf(Me) gives the unmanaged size of the whole layout, which sets
					' both the buffer size and the length of the returned string.
					Dim iTotalBytes As Integer = Marshal.SizeOf(Me)
					' The array is declared with an upper bound of size minus one, so it holds
					' exactly iTotalBytes elements.
					Dim rawDatas(Marshal.SizeOf(Me) - 1) As Byte
					' The buffer lives outside the managed heap, so the garbage collector never
					' reclaims it, and the Finally below has to free it.
					Dim rawreturnData As IntPtr = Marshal.AllocHGlobal(iTotalBytes)
					Try
						' StructureToPtr writes each Char array into its fixed slot, and it
						' expects each array to hold its SizeConst elements. A field of another
						' length can make this call throw, and the outer Catch then reports it.
						Marshal.StructureToPtr(Me, rawreturnData, True)
						' The bytes are copied into the managed array before the Finally runs,
						' because the pointer is no longer valid after FreeHGlobal.
						Marshal.Copy(rawreturnData, rawDatas, 0, iTotalBytes)
					Finally
						Marshal.FreeHGlobal(rawreturnData)
					End Try
					' One character is produced per byte, so a 560-byte record becomes a
					' 560-character string whose character positions equal the byte offsets.
					Return ByteArrayToString(rawDatas)
				Catch ex As Exception
					' The error first appears in a modal message box, which blocks the calling
					' thread until someone dismisses it, and is then rethrown.
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					' The new ApplicationException carries the original message and stack trace
					' only as text in its own message, not as an inner exception.
					Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try

			End Function

			''' <summary>Provides way to populate structure via serialization</summary>
			''' <param name="str">Serialized string representing structure</param>
			''' <returns>Structure populated with str values</returns>
			Friend Function FromString(str As String) As D_EMP_POSITION.QDBIStruct
				' Me supplies only its type and size. The parsed values come back in a new
				' structure and Me is left unchanged, so callers must use the return value.
				Try
					Dim iTotalBytes As Integer = Marshal.SizeOf(Me)
					' PadRight counts characters, so with a 560-byte record a 100-character input
					' gains 460 trailing spaces. StringToHGlobalAnsi then writes the text as ANSI
					' bytes followed by a null terminator. For Nothing the padding is skipped, and
					' StringToHGlobalAnsi returns IntPtr.Zero.
					Dim rawreturnData As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iTotalBytes)))
					' PtrToStructure always reads Marshal.SizeOf bytes from the copied string, so
					' a shorter str was padded with spaces to that many single-byte characters;
					' anything past that length is ignored. The tail of a shorter record is
					' therefore blank.
					Dim _retStruct As D_EMP_POSITION.QDBIStruct = CType(Marshal.PtrToStructure(rawreturnData, Me.GetType), D_EMP_POSITION.QDBIStruct)
					' The buffer can be freed once PtrToStructure has copied the values out,
					' because the returned structure holds its own managed arrays from then on.
					Marshal.FreeHGlobal(rawreturnData)
					Return _retStruct
				Catch ex As Exception
					' Failures are reported the same way as in AsString: a message box first, then
					' an ApplicationException with the details as text.
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try

			End Function

			''' <summary>
			''' Builds the text one byte at a time, so the output length equals the array length.
			''' Bytes below 128 become the character with the same code, which FromString writes
			''' back as the same byte.
			''' </summary>
			Private Shared Function ByteArrayToString(byteArray() As Byte) As String
				Try
					' The blank fallback length comes from the marshaled size of sQDBIInt rather
					' than from the array, since that length is only used when there is no array
					' to measure.
					Dim _length As Integer = Marshal.SizeOf(sQDBIInt)
					' A missing array yields a string made only of spaces. An empty string passed
					' to FromString is padded to that same all-blank form.
					If byteArray Is Nothing Then Return New String(CChar(Space(1)), _length)

					Dim _result As String = ""
					For Each _byte As Byte In byteArray
						' Chr takes the byte as a character code; for values 128 and above, the
						' character depends on the current culture's ANSI code page.
						_result &= Chr(_byte).ToString
					Next

					Return _result
				Catch ex As Exception
					' Reported like the other two methods, with the method name in the text to
					' tell the three apart.
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try

			End Function

		End Structure
	End Structure
End Class
