' Builds a flat string for one PC_ASN_ALLOCATION record in one of two fixed-width layouts, chosen
' by the format code the caller passes. AsString copies the structure's fields into either the
' sQDBIInt or the sHPInt record, in the order of the field list at the end of the class. Each
' value goes through a QSSHPNET helper with the width or digit count from that list. The method
' then returns that record's own AsString. Null strings become blanks of the field width, and any
' conversion error is shown in a message box and rethrown as an ApplicationException with the same
' text.
Imports LorroZo.TELTANORClasses
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY

	' Data Structure for table: PC_ASN_ALLOCATION

	Partial Public Structure PC_ASN_ALLOCATION
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' Implements IMasterfileRetriever.AsString. The chosen record is overwritten field by
		''' field on every call before it is read back, so the result reflects only the current
		''' field values.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			' Holds the normalised format code. It is compared once and not used again.
			Dim DataFormatStringPart As String

			' Trimming and uppercasing make the test ignore case and surrounding spaces: " qdbi "
			' becomes "QDBI" and takes the first branch. Any other code, including an empty
			' string, falls through to the HP layout.
			DataFormatStringPart = Trim(UCase(DataFormatString))
			If DataFormatStringPart = "QDBI" Then
				Try
					' Numeric digit counts follow the picture clauses in the list below. The 9(09)
					' key is sent as 9 digits with 0 decimals. The S9(03)V9(04) percentage uses
					' the signed QDBI converter with 3 integer and 4 fractional digits, so 12.5,
					' with 2 integer digits and 1 fractional digit, is within range.
					With sQDBIInt
'DimTags(StringTransferQdbi|zq:)$
						If PcaaDiNo Is Nothing = False Then
							' In this branch the district number goes through InflateString with
							' "0" and False as the extra arguments, rather than VBStrToHPStr. The
							' value is still padded to 3 first, so "7" reaches the helper as "7"
							' followed by two spaces.
							.PcaaDiNo = QSSHPNET.InflateString(PcaaDiNo.PadRight(3), 3, "0", False)
						Else
							' A null district number is sent as three spaces through the same
							' helper and arguments, so the two cases differ only in the input
							' string.
							.PcaaDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
						End If
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaSsn = QSSHPNET.VarToHPUnsignedNum(PcaaSsn, 9, 0)
'DimTags(StringTransferQdbi|zq:)$
						If PcaaYrNo Is Nothing = False Then
							' The year uses the QDBI year converter with "XXXX" as its second
							' argument. The HP branch copies it as a plain 4-character string
							' instead.
							.PcaaYrNo = QSSHPNET.VBStrToQDBIYear(PcaaYrNo.PadRight(4), "XXXX")
						Else
							' A null year still passes through the year converter, as four spaces.
							.PcaaYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
						End If
'DimTags(StringTransferQdbi|zq:)$
						If PcaaSeq Is Nothing = False Then
							' PadRight only lengthens a string, so a value of two or more
							' characters reaches VBStrToHPStr unchanged, with the width 2 passed
							' separately. "5" becomes "5 " before conversion.
							.PcaaSeq = QSSHPNET.VBStrToHPStr(PcaaSeq.PadRight(2), 2)
						Else
							.PcaaSeq = QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
'DimTags(DateTransferQdbi|zq:)$
						.PcaaDateStart = QSSHPNET.VBDateToHPUnsignedNum(PcaaDateStart)
'DimTags(DateTransferQdbi|zq:)$
						.PcaaDateEnd = QSSHPNET.VBDateToHPUnsignedNum(PcaaDateEnd)
'DimTags(StringTransferQdbi|zq:)$
						If PcaaLocation Is Nothing = False Then
							' Location, function, funding class and comment all follow this
							' pattern, with widths 4, 6, 4 and 30 taken from the field list.
							.PcaaLocation = QSSHPNET.VBStrToHPStr(PcaaLocation.PadRight(4), 4)
						Else
							.PcaaLocation = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
'DimTags(StringTransferQdbi|zq:)$
						If PcaaFunction Is Nothing = False Then
							.PcaaFunction = QSSHPNET.VBStrToHPStr(PcaaFunction.PadRight(6), 6)
						Else
							.PcaaFunction = QSSHPNET.VBStrToHPStr(Space(6), 6)
						End If
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaPercentage = QSSHPNET.VarToQDBISignedNum(PcaaPercentage, 3, 4)
'DimTags(StringTransferQdbi|zq:)$
						If PcaaFundingClass Is Nothing = False Then
							.PcaaFundingClass = QSSHPNET.VBStrToHPStr(PcaaFundingClass.PadRight(4), 4)
						Else
							' A null funding class is written as four blanks, so the slot never
							' keeps a value stored by an earlier call.
							.PcaaFundingClass = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
'DimTags(StringTransferQdbi|zq:)$
						If PcaaComment Is Nothing = False Then
							' The comment is the widest text field at 30 characters, and a short
							' value is blank-filled to that width before conversion.
							.PcaaComment = QSSHPNET.VBStrToHPStr(PcaaComment.PadRight(30), 30)
						Else
							.PcaaComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
						End If
'DimTags(StringTransferQdbi|zq:)$
						If PcaaWork_day1 Is Nothing = False Then
							' Each of the seven work days is one character, followed by unsigned
							' start and end times of 8 digits with no decimals. The seven groups
							' differ only in their index.
							.PcaaWork_day1 = QSSHPNET.VBStrToHPStr(PcaaWork_day1.PadRight(1), 1)
						Else
							' A null day becomes a single space, so an unused day still fills its
							' one-character slot.
							.PcaaWork_day1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaWork_startTime1 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_startTime1, 8, 0)
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaWork_endTime1 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_endTime1, 8, 0)
'DimTags(StringTransferQdbi|zq:)$
						If PcaaWork_day2 Is Nothing = False Then
							.PcaaWork_day2 = QSSHPNET.VBStrToHPStr(PcaaWork_day2.PadRight(1), 1)
						Else
							.PcaaWork_day2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaWork_startTime2 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_startTime2, 8, 0)
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaWork_endTime2 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_endTime2, 8, 0)
'DimTags(StringTransferQdbi|zq:)$
						If PcaaWork_day3 Is Nothing = False Then
							.PcaaWork_day3 = QSSHPNET.VBStrToHPStr(PcaaWork_day3.PadRight(1), 1)
						Else
							.PcaaWork_day3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaWork_startTime3 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_startTime3, 8, 0)
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaWork_endTime3 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_endTime3, 8, 0)
'DimTags(StringTransferQdbi|zq:)$
						If PcaaWork_day4 Is Nothing = False Then
							.PcaaWork_day4 = QSSHPNET.VBStrToHPStr(PcaaWork_day4.PadRight(1), 1)
						Else
							.PcaaWork_day4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaWork_startTime4 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_startTime4, 8, 0)
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaWork_endTime4 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_endTime4, 8, 0)
'DimTags(StringTransferQdbi|zq:)$
						If PcaaWork_day5 Is Nothing = False Then
							.PcaaWork_day5 = QSSHPNET.VBStrToHPStr(PcaaWork_day5.PadRight(1), 1)
						Else
							.PcaaWork_day5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaWork_startTime5 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_startTime5, 8, 0)
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaWork_endTime5 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_endTime5, 8, 0)
'DimTags(StringTransferQdbi|zq:)$
						If PcaaWork_day6 Is Nothing = False Then
							.PcaaWork_day6 = QSSHPNET.VBStrToHPStr(PcaaWork_day6.PadRight(1), 1)
						Else
							.PcaaWork_day6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaWork_startTime6 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_startTime6, 8, 0)
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaWork_endTime6 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_endTime6, 8, 0)
'DimTags(StringTransferQdbi|zq:)$
						If PcaaWork_day7 Is Nothing = False Then
							' The seventh day group is the last repeat, and the audit fields
							' follow it.
							.PcaaWork_day7 = QSSHPNET.VBStrToHPStr(PcaaWork_day7.PadRight(1), 1)
						Else
							.PcaaWork_day7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaWork_startTime7 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_startTime7, 8, 0)
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaWork_endTime7 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_endTime7, 8, 0)
'DimTags(StringTransferQdbi|zq:)$
						If PcaaAuditId Is Nothing = False Then
							' The audit id is padded to 8, matching X(8) in the list.
							.PcaaAuditId = QSSHPNET.VBStrToHPStr(PcaaAuditId.PadRight(8), 8)
						Else
							.PcaaAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
						End If
'DimTags(DateTransferQdbi|zq:)$
						.PcaaAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PcaaAuditDate)
'DimTags(NumericTransferQdbi|zq:)$
						.PcaaAuditTime = QSSHPNET.VarToHPUnsignedNum(PcaaAuditTime, 8, 0)

					End With
					' The final text is produced by sQDBIInt.AsString. This method only decides
					' what each field holds. sHPInt is not touched in this branch.
					Return sQDBIInt.AsString
				Catch ex As Exception
					' MsgBox shows a modal dialog before the throw, so in an interactive session
					' the caller receives the exception only after the dialog is dismissed.
					MsgBox("Error in public AsString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					' The new exception carries the caught message and stack trace as text and
					' does not set the caught exception as InnerException. Callers see the first
					' failure only through this string.
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			Else
				' Taken for every format code other than QDBI.
				Try
					' HP layout: the same fields in the same order, but the district number and
					' year are converted with VBStrToHPStr like other strings. The percentage uses
					' VarToCOMP3 with the same 3 and 4 digit counts instead of the signed QDBI
					' converter.
					With sHPInt
'DimTags(StringTransferHp|zq:)$
						If PcaaDiNo Is Nothing = False Then
							' A plain string copy padded to 3, without the "0" fill argument used
							' in the QDBI branch.
							.PcaaDiNo = QSSHPNET.VBStrToHPStr(PcaaDiNo.PadRight(3), 3)
						Else
							.PcaaDiNo = QSSHPNET.VBStrToHPStr(Space(3), 3)
						End If
'DimTags(NumericTransferHp|zq:)$
						.PcaaSsn = QSSHPNET.VarToHPUnsignedNum(PcaaSsn, 9, 0)
'DimTags(StringTransferHp|zq:)$
						If PcaaYrNo Is Nothing = False Then
							' Here the year is an ordinary 4-character string with no "XXXX"
							' argument.
							.PcaaYrNo = QSSHPNET.VBStrToHPStr(PcaaYrNo.PadRight(4), 4)
						Else
							.PcaaYrNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
'DimTags(StringTransferHp|zq:)$
						If PcaaSeq Is Nothing = False Then
							.PcaaSeq = QSSHPNET.VBStrToHPStr(PcaaSeq.PadRight(2), 2)
						Else
							.PcaaSeq = QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
'DimTags(DateTransferHp|zq:)$
						.PcaaDateStart = QSSHPNET.VBDateToHPUnsignedNum(PcaaDateStart)
'DimTags(DateTransferHp|zq:)$
						.PcaaDateEnd = QSSHPNET.VBDateToHPUnsignedNum(PcaaDateEnd)
'DimTags(StringTransferHp|zq:)$
						If PcaaLocation Is Nothing = False Then
							.PcaaLocation = QSSHPNET.VBStrToHPStr(PcaaLocation.PadRight(4), 4)
						Else
							' A null location is written as four blanks, the same as in the QDBI
							' branch.
							.PcaaLocation = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
'DimTags(StringTransferHp|zq:)$
						If PcaaFunction Is Nothing = False Then
							.PcaaFunction = QSSHPNET.VBStrToHPStr(PcaaFunction.PadRight(6), 6)
						Else
							.PcaaFunction = QSSHPNET.VBStrToHPStr(Space(6), 6)
						End If
'DimTags(NumericTransferHp|zq:)$
						.PcaaPercentage = QSSHPNET.VarToCOMP3(PcaaPercentage, 3, 4)
'DimTags(StringTransferHp|zq:)$
						If PcaaFundingClass Is Nothing = False Then
							.PcaaFundingClass = QSSHPNET.VBStrToHPStr(PcaaFundingClass.PadRight(4), 4)
						Else
							.PcaaFundingClass = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
'DimTags(StringTransferHp|zq:)$
						If PcaaComment Is Nothing = False Then
							.PcaaComment = QSSHPNET.VBStrToHPStr(PcaaComment.PadRight(30), 30)
						Else
							' The comment handling matches the QDBI branch exactly.
							.PcaaComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
						End If
'DimTags(StringTransferHp|zq:)$
						If PcaaWork_day1 Is Nothing = False Then
							' The day and time groups match the QDBI branch, using the same
							' unsigned 8-digit conversion for every time.
							.PcaaWork_day1 = QSSHPNET.VBStrToHPStr(PcaaWork_day1.PadRight(1), 1)
						Else
							.PcaaWork_day1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
'DimTags(NumericTransferHp|zq:)$
						.PcaaWork_startTime1 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_startTime1, 8, 0)
'DimTags(NumericTransferHp|zq:)$
						.PcaaWork_endTime1 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_endTime1, 8, 0)
'DimTags(StringTransferHp|zq:)$
						If PcaaWork_day2 Is Nothing = False Then
							.PcaaWork_day2 = QSSHPNET.VBStrToHPStr(PcaaWork_day2.PadRight(1), 1)
						Else
							.PcaaWork_day2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
'DimTags(NumericTransferHp|zq:)$
						.PcaaWork_startTime2 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_startTime2, 8, 0)
'DimTags(NumericTransferHp|zq:)$
						.PcaaWork_endTime2 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_endTime2, 8, 0)
'DimTags(StringTransferHp|zq:)$
						If PcaaWork_day3 Is Nothing = False Then
							.PcaaWork_day3 = QSSHPNET.VBStrToHPStr(PcaaWork_day3.PadRight(1), 1)
						Else
							.PcaaWork_day3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
'DimTags(NumericTransferHp|zq:)$
						.PcaaWork_startTime3 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_startTime3, 8, 0)
'DimTags(NumericTransferHp|zq:)$
						.PcaaWork_endTime3 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_endTime3, 8, 0)
'DimTags(StringTransferHp|zq:)$
						If PcaaWork_day4 Is Nothing = False Then
							.PcaaWork_day4 = QSSHPNET.VBStrToHPStr(PcaaWork_day4.PadRight(1), 1)
						Else
							.PcaaWork_day4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
'DimTags(NumericTransferHp|zq:)$
						.PcaaWork_startTime4 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_startTime4, 8, 0)
'DimTags(NumericTransferHp|zq:)$
						.PcaaWork_endTime4 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_endTime4, 8, 0)
'DimTags(StringTransferHp|zq:)$
						If PcaaWork_day5 Is Nothing = False Then
							.PcaaWork_day5 = QSSHPNET.VBStrToHPStr(PcaaWork_day5.PadRight(1), 1)
						Else
							.PcaaWork_day5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
'DimTags(NumericTransferHp|zq:)$
						.PcaaWork_startTime5 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_startTime5, 8, 0)
'DimTags(NumericTransferHp|zq:)$
						.PcaaWork_endTime5 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_endTime5, 8, 0)
'DimTags(StringTransferHp|zq:)$
						If PcaaWork_day6 Is Nothing = False Then
							.PcaaWork_day6 = QSSHPNET.VBStrToHPStr(PcaaWork_day6.PadRight(1), 1)
						Else
							.PcaaWork_day6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
'DimTags(NumericTransferHp|zq:)$
						.PcaaWork_startTime6 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_startTime6, 8, 0)
'DimTags(NumericTransferHp|zq:)$
						.PcaaWork_endTime6 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_endTime6, 8, 0)
'DimTags(StringTransferHp|zq:)$
						If PcaaWork_day7 Is Nothing = False Then
							' The seventh day group ends the repeats. The audit id, date and time
							' follow with the same conversions as in the QDBI branch.
							.PcaaWork_day7 = QSSHPNET.VBStrToHPStr(PcaaWork_day7.PadRight(1), 1)
						Else
							.PcaaWork_day7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
'DimTags(NumericTransferHp|zq:)$
						.PcaaWork_startTime7 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_startTime7, 8, 0)
'DimTags(NumericTransferHp|zq:)$
						.PcaaWork_endTime7 = QSSHPNET.VarToHPUnsignedNum(PcaaWork_endTime7, 8, 0)
'DimTags(StringTransferHp|zq:)$
						If PcaaAuditId Is Nothing = False Then
							.PcaaAuditId = QSSHPNET.VBStrToHPStr(PcaaAuditId.PadRight(8), 8)
						Else
							' A null audit id is sent as eight spaces.
							.PcaaAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
						End If
'DimTags(DateTransferHp|zq:)$
						.PcaaAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PcaaAuditDate)
'DimTags(NumericTransferHp|zq:)$
						.PcaaAuditTime = QSSHPNET.VarToHPUnsignedNum(PcaaAuditTime, 8, 0)

					End With
					' Returns the HP record's own text. sQDBIInt keeps whatever an earlier QDBI
					' call stored.
					Return sHPInt.AsString
				Catch ex As Exception
					' The text is identical to the QDBI branch, so the message does not say which
					' layout was being built when the error occurred.
					MsgBox("Error in public AsString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					' The same wrapping as in the QDBI branch. The caller gets an
					' ApplicationException whichever helper failed.
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End If

		End Function

	End Structure

'=== (DM:21-25) Data Structure for table: PC_ASN_ALLOCATION
' PcaaDiNo                     X(03)             District Number
' PcaaSsn                      9(09)             Person Key
' PcaaYrNo                     X(04)             Year
' PcaaSeq                      X(02)             Sequence
' PcaaDateStart                S9(08)            Date Start
' PcaaDateEnd                  S9(08)            Date End
' PcaaLocation                 X(04)             Location
' PcaaFunction                 X(06)             Grant Number or Program Code
' PcaaPercentage               S9(03)V9(04)      Percentage
' PcaaFundingClass             X(04)             Funding Class
' PcaaComment                  X(30)             Comment
' PcaaWork_day1                X(1)              DayOfWeek
' PcaaWork_startTime1          9(8)              Start Time
' PcaaWork_endTime1            9(8)              End Time
' PcaaWork_day2                X(1)              DayOfWeek
' PcaaWork_startTime2          9(8)              Start Time
' PcaaWork_endTime2            9(8)              End Time
' PcaaWork_day3                X(1)              DayOfWeek
' PcaaWork_startTime3          9(8)              Start Time
' PcaaWork_endTime3            9(8)              End Time
' PcaaWork_day4                X(1)              DayOfWeek
' PcaaWork_startTime4          9(8)              Start Time
' PcaaWork_endTime4            9(8)              End Time
' PcaaWork_day5                X(1)              DayOfWeek
' PcaaWork_startTime5          9(8)              Start Time
' PcaaWork_endTime5            9(8)              End Time
' PcaaWork_day6                X(1)              DayOfWeek
' PcaaWork_startTime6          9(8)              Start Time
' PcaaWork_endTime6            9(8)              End Time
' PcaaWork_day7                X(1)              DayOfWeek
' PcaaWork_startTime7          9(8)              Start Time
' PcaaWork_endTime7            9(8)              End Time
' PcaaAuditId                  X(8)              Audit Id TO shortened
' PcaaAuditDate                S9(08)            Audit Date
' PcaaAuditTime                9(08)             Audit Time

End Class
