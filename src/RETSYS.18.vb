' Converts one fixed-width personnel rates group record between its flat text form and the
' D_PERS_RATES_GRP structure, serving as that record's IMasterfileRetriever. StringToObject hands
' the text to FromString, which picks a layout by format name: "QDBI" text is parsed into sQDBIInt
' and any other name into the nested HPStruct. Each raw field is then converted to a string, date
' or scaled number on a freshly built structure, and ObjectToString goes the other way through
' AsString. HPStruct maps text to its 160-byte record by marshaling every field as a fixed array
' of one-byte ANSI characters. Each method with a Try block shows a failure in a message box and
' then throws an ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetShared

Partial Public Class RETSYS

	Partial Public Structure D_PERS_RATES_GRP
		Implements IMasterfileRetriever


		''' <summary>
		''' Builds and returns a new structure rather than filling Me, so the caller must use the
		''' return value. The format name is trimmed and upper-cased before matching, so " qdbi "
		''' selects the QDBI branch, while Nothing (Trim turns it into "") or any other name selects
		''' the HP layout. The parsed raw record is kept in sQDBIInt or sHPInt, which are fields
		''' rather than locals, so it remains there after the call.
		''' </summary>
		Public Function FromString(str As String, DataFormatString As String) As D_PERS_RATES_GRP
			Try
				' The indexed assignments below need the constructor to have sized DprgMaxRateType
				' and DprgMaxAmount to at least 3 elements, DprgRfuRates to 4 and DprgRfuAmounts
				' to 6; a shorter array throws and ends in the Catch.
				Dim reg As New D_PERS_RATES_GRP(Nothing)
				Select Case UCase(Trim(DataFormatString))
					Case "QDBI"
						' In this layout every rate and factor field is read by QDBISignedNumToVar
						' with a second argument of 7, and every amount field with 2.
						sQDBIInt = sQDBIInt.FromString(str)
						' Only this branch passes the Di number through DeflateString, with
						' arguments 2, "0" and True; the HP branch converts the same field as
						' plain text.
						reg.DprgDiNo = DeflateString(sQDBIInt.DprgDiNo, 2, "0", True) ' Deflated Di No
						reg.DprgGroup = HPStrToVBStr(sQDBIInt.DprgGroup) ' Deflated Group
						reg.DprgDistNo = DeflateString(sQDBIInt.DprgDiNo, 2, "0", True) ' Deflated Dist No
						reg.DprgGroupNo = HPStrToVBStr(sQDBIInt.DprgGroup) ' Deflated Group No
						reg.DprgRateId = HPStrToVBStr(sQDBIInt.DprgRateId) ' Bit Id
						reg.DprgRateIdType = HPStrToVBStr(sQDBIInt.DprgRateIdType) ' Bit Id Type
						' Dates arrive here as unsigned numbers and in the HP branch as COMP
						' fields, so the two branches use different date converters for the same
						' field.
						reg.DprgBeginDate = HPUnsignedNumToVBDate(sQDBIInt.DprgBeginDate) ' Begin Date
						reg.DprgEndDate = HPUnsignedNumToVBDate(sQDBIInt.DprgEndDate) ' End Date
						reg.DprgEeRate = QDBISignedNumToVar(sQDBIInt.DprgEeRate, 7) ' Deduction Rate
						reg.DprgEeDeduct = QDBISignedNumToVar(sQDBIInt.DprgEeDeduct, 2) ' Deduction
						reg.DprgEeMin = QDBISignedNumToVar(sQDBIInt.DprgEeMin, 2) ' Minimum Employee Contribution
						reg.DprgEeMinFactor = QDBISignedNumToVar(sQDBIInt.DprgEeMinFactor, 7) ' Minimum Employee Contribution Factor
						reg.DprgSurvBenRate = QDBISignedNumToVar(sQDBIInt.DprgSurvBenRate, 2) ' Survivor Benefit Rate
						reg.DprgErRate = QDBISignedNumToVar(sQDBIInt.DprgErRate, 7) ' Employer Rate
						reg.DprgMaxRateType(0) = HPStrToVBStr(sQDBIInt.DprgMaxRateType_1) ' Maximum Rate Type
						reg.DprgMaxRateType(1) = HPStrToVBStr(sQDBIInt.DprgMaxRateType_2) ' Maximum Rate Type
						reg.DprgMaxRateType(2) = HPStrToVBStr(sQDBIInt.DprgMaxRateType_3) ' Maximum Rate Type
						reg.DprgMaxAmount(0) = QDBISignedNumToVar(sQDBIInt.DprgMaxAmount_1, 2) ' Maximum Amount/Percent
						reg.DprgMaxAmount(1) = QDBISignedNumToVar(sQDBIInt.DprgMaxAmount_2, 2) ' Maximum Amount/Percent
						reg.DprgMaxAmount(2) = QDBISignedNumToVar(sQDBIInt.DprgMaxAmount_3, 2) ' Maximum Amount/Percent
						reg.DprgRfuX36 = HPStrToVBStr(sQDBIInt.DprgRfuX36) ' RFU
						reg.DprgRevLimitRate = QDBISignedNumToVar(sQDBIInt.DprgRevLimitRate, 7) ' Revenue Limit Contribution Rate
						reg.DprgRevLimitRedRate = QDBISignedNumToVar(sQDBIInt.DprgRevLimitRedRate, 7) ' Revenue Limit Reduced Contribution Rate
						reg.DprgRfuRates(0) = QDBISignedNumToVar(sQDBIInt.DprgRfuRates_1, 7) ' RFU
						reg.DprgRfuRates(1) = QDBISignedNumToVar(sQDBIInt.DprgRfuRates_2, 7) ' RFU
						reg.DprgRfuRates(2) = QDBISignedNumToVar(sQDBIInt.DprgRfuRates_3, 7) ' RFU
						reg.DprgRfuRates(3) = QDBISignedNumToVar(sQDBIInt.DprgRfuRates_4, 7) ' RFU
						reg.DprgRfuAmounts(0) = QDBISignedNumToVar(sQDBIInt.DprgRfuAmounts_1, 2) ' RFU
						reg.DprgRfuAmounts(1) = QDBISignedNumToVar(sQDBIInt.DprgRfuAmounts_2, 2) ' RFU
						reg.DprgRfuAmounts(2) = QDBISignedNumToVar(sQDBIInt.DprgRfuAmounts_3, 2) ' RFU
						reg.DprgRfuAmounts(3) = QDBISignedNumToVar(sQDBIInt.DprgRfuAmounts_4, 2) ' RFU
						reg.DprgRfuAmounts(4) = QDBISignedNumToVar(sQDBIInt.DprgRfuAmounts_5, 2) ' RFU
						reg.DprgRfuAmounts(5) = QDBISignedNumToVar(sQDBIInt.DprgRfuAmounts_6, 2) ' RFU
						reg.DprgAuditId = HPStrToVBStr(sQDBIInt.DprgAuditId) ' Audit Employee
						reg.DprgAuditDate = HPUnsignedNumToVBDate(sQDBIInt.DprgAuditDate) ' Audit Date
						' Audit time is the only numeric field read with the unsigned converter,
						' using a second argument of 0.
						reg.DprgAuditTime = HPUnsignedNumToVar(sQDBIInt.DprgAuditTime, 0) ' Audit Time
					Case Else
						' HPStruct.FromString is called on the sHPInt instance but returns a new
						' HPStruct, which is why the result is assigned back. Only the first 160
						' bytes of the padded text are read.
						sHPInt = sHPInt.FromString(str)
						reg.DprgDiNo = HPStrToVBStr(sHPInt.DprgDiNo) ' Deflated Di No
						reg.DprgGroup = HPStrToVBStr(sHPInt.DprgGroup) ' Deflated Group
						reg.DprgDistNo = HPStrToVBStr(sHPInt.DprgDistNo) ' Deflated Dist No
						reg.DprgGroupNo = HPStrToVBStr(sHPInt.DprgGroupNo) ' Deflated Group No
						reg.DprgRateId = HPStrToVBStr(sHPInt.DprgRateId) ' Bit Id
						reg.DprgRateIdType = HPStrToVBStr(sHPInt.DprgRateIdType) ' Bit Id Type
						reg.DprgBeginDate = COMPToVBDate(sHPInt.DprgBeginDate) ' Begin Date
						reg.DprgEndDate = COMPToVBDate(sHPInt.DprgEndDate) ' End Date
						' COMP3ToVar gets 0 and 7 for rates and factors, and 5 and 2 for amounts.
						' The last argument matches the scale the QDBI branch uses for the same
						' field.
						reg.DprgEeRate = COMP3ToVar(sHPInt.DprgEeRate, 0, 7) ' Deduction Rate
						reg.DprgEeDeduct = COMP3ToVar(sHPInt.DprgEeDeduct, 5, 2) ' Deduction
						reg.DprgEeMin = COMP3ToVar(sHPInt.DprgEeMin, 5, 2) ' Minimum Employee Contribution
						reg.DprgEeMinFactor = COMP3ToVar(sHPInt.DprgEeMinFactor, 0, 7) ' Minimum Employee Contribution Factor
						reg.DprgSurvBenRate = COMP3ToVar(sHPInt.DprgSurvBenRate, 5, 2) ' Survivor Benefit Rate
						reg.DprgErRate = COMP3ToVar(sHPInt.DprgErRate, 0, 7) ' Employer Rate
						reg.DprgMaxRateType(0) = HPStrToVBStr(sHPInt.DprgMaxRateType_1) ' Maximum Rate Type
						reg.DprgMaxRateType(1) = HPStrToVBStr(sHPInt.DprgMaxRateType_2) ' Maximum Rate Type
						reg.DprgMaxRateType(2) = HPStrToVBStr(sHPInt.DprgMaxRateType_3) ' Maximum Rate Type
						reg.DprgMaxAmount(0) = COMP3ToVar(sHPInt.DprgMaxAmount_1, 5, 2) ' Maximum Amount/Percent
						reg.DprgMaxAmount(1) = COMP3ToVar(sHPInt.DprgMaxAmount_2, 5, 2) ' Maximum Amount/Percent
						reg.DprgMaxAmount(2) = COMP3ToVar(sHPInt.DprgMaxAmount_3, 5, 2) ' Maximum Amount/Percent
						reg.DprgRfuX36 = HPStrToVBStr(sHPInt.DprgRfuX36) ' RFU
						reg.DprgRevLimitRate = COMP3ToVar(sHPInt.DprgRevLimitRate, 0, 7) ' Revenue Limit Contribution Rate
						reg.DprgRevLimitRedRate = COMP3ToVar(sHPInt.DprgRevLimitRedRate, 0, 7) ' Revenue Limit Reduced Contribution Rate
						reg.DprgRfuRates(0) = COMP3ToVar(sHPInt.DprgRfuRates_1, 0, 7) ' RFU
						reg.DprgRfuRates(1) = COMP3ToVar(sHPInt.DprgRfuRates_2, 0, 7) ' RFU
						reg.DprgRfuRates(2) = COMP3ToVar(sHPInt.DprgRfuRates_3, 0, 7) ' RFU
						reg.DprgRfuRates(3) = COMP3ToVar(sHPInt.DprgRfuRates_4, 0, 7) ' RFU
						reg.DprgRfuAmounts(0) = COMP3ToVar(sHPInt.DprgRfuAmounts_1, 5, 2) ' RFU
						reg.DprgRfuAmounts(1) = COMP3ToVar(sHPInt.DprgRfuAmounts_2, 5, 2) ' RFU
						reg.DprgRfuAmounts(2) = COMP3ToVar(sHPInt.DprgRfuAmounts_3, 5, 2) ' RFU
						reg.DprgRfuAmounts(3) = COMP3ToVar(sHPInt.DprgRfuAmounts_4, 5, 2) ' RFU
						reg.DprgRfuAmounts(4) = COMP3ToVar(sHPInt.DprgRfuAmounts_5, 5, 2) ' RFU
						reg.DprgRfuAmounts(5) = COMP3ToVar(sHPInt.DprgRfuAmounts_6, 5, 2) ' RFU
						reg.DprgAuditId = HPStrToVBStr(sHPInt.DprgAuditId) ' Audit Employee
						reg.DprgAuditDate = COMPToVBDate(sHPInt.DprgAuditDate) ' Audit Date
						' Audit time goes through COMPToVar rather than the COMP3 converter used
						' for the other numeric fields.
						reg.DprgAuditTime = COMPToVar(sHPInt.DprgAuditTime, 0) ' Audit Time
				End Select
				' Reached only when every conversion succeeded, so a failure never hands back a
				' partly filled structure.
				FromString = reg
			Catch ex As Exception
				' The dialog blocks until it is dismissed, and then the error is rethrown as an
				' ApplicationException whose text carries the original message and stack trace.
				' The original exception is not attached as InnerException, so callers cannot
				' catch it by its own type.
				MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_PERS_RATES_GRP.  " & _
					   "message>" & ex.Message.ToString & "<stacktrace>" & _
					   ex.StackTrace.ToString)
				Throw New ApplicationException(("Error in Public FromString.  Class>RETSYS and " & _
										 "structure>D_PERS_RATES_GRP.  message>" & _
										 ex.Message.ToString & "<stacktrace>" & _
										 ex.StackTrace.ToString))
			End Try
		End Function

		''' <summary>
		''' Serializes this structure through the outer AsString, using the same format name; the
		''' resulting text is what FromString reads back.
		''' </summary>
		Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
			Return AsString(DataFormatString)
		End Function

		''' <summary>
		''' Returns the parsed structure boxed as IMasterfileRetriever, so callers must cast it back
		''' to D_PERS_RATES_GRP to reach its fields.
		''' </summary>
		Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			Return FromString(str, DataFormatString)
		End Function

#Region "Internals"

		''' <summary>
		''' Field order and SizeConst values define the record layout. Marshaled at one byte per
		''' Char, the widths add up to 14 bytes of keys, 8 of dates, 24 of rates and amounts, 6 of
		''' maximum rate types, 12 of maximum amounts, 36 reserved, 48 of further rates and amounts
		''' and 12 of audit fields, 160 bytes in all. Changing a width or moving a field shifts the
		''' offset of every later field.
		''' </summary>
		Private Structure HPStruct
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
			Friend DprgDiNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
			Friend DprgGroup() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
			Friend DprgDistNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
			Friend DprgGroupNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgRateId() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
			Friend DprgRateIdType() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgBeginDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgEndDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgEeRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgEeDeduct() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgEeMin() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgEeMinFactor() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgSurvBenRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgErRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
			Friend DprgMaxRateType_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
			Friend DprgMaxRateType_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
			Friend DprgMaxRateType_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgMaxAmount_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgMaxAmount_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgMaxAmount_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=36)>
			Friend DprgRfuX36() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgRevLimitRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgRevLimitRedRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgRfuRates_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgRfuRates_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgRfuRates_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgRfuRates_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgRfuAmounts_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgRfuAmounts_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgRfuAmounts_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgRfuAmounts_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgRfuAmounts_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgRfuAmounts_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgAuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgAuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
			Friend DprgAuditTime() As Char

			''' <summary>
			''' Copies the marshaled layout into unmanaged memory and then into a byte array, so
			''' each byte becomes one character of a string as long as Marshal.SizeOf(Me), which is
			''' 160. The memory is released in Finally even if a copy step throws.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim Size As Integer = Marshal.SizeOf(Me)
					Dim arr(Marshal.SizeOf(Me) - 1) As Byte
					Dim ptr As IntPtr = Marshal.AllocHGlobal(Size)
					Try
						Marshal.StructureToPtr(Me, ptr, True)
						Marshal.Copy(ptr, arr, 0, Size)
					Finally
						Marshal.FreeHGlobal(ptr)
					End Try
					AsString = ByteArrayToString(arr)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_RATES_GRP.  " & _
						   "message>" & ex.Message.ToString & "<stacktrace>" & _
						   ex.StackTrace.ToString)
					Throw New ApplicationException(("Error in Internal AsString.  Class>RETSYS and " & _
											 "structure>D_PERS_RATES_GRP.  message>" & _
											 ex.Message.ToString & "<stacktrace>" & _
											 ex.StackTrace.ToString))
				End Try
			End Function

			''' <summary>
			''' Uses Me only for its type and size and returns the parsed record as a new value.
			''' </summary>
			Friend Function FromString(str As String) As HPStruct
				Try
					Dim Size As Integer = Marshal.SizeOf(Me)
					' The string is copied out as ANSI bytes with a trailing null, and
					' PtrToStructure then reads the full record width from it. A shorter str is
					' therefore first padded with spaces to that many single-byte characters.
					' Characters outside the system ANSI code page are replaced, so values only come
					' back unchanged when they were written with the same code page.
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
					Dim obj As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType),
												HPStruct)
					' The unmanaged copy is needed only until PtrToStructure has built the managed
					' arrays, which is why it can be freed here.
					Marshal.FreeHGlobal(ptr)
					FromString = obj
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>RETSYS and structure>" & _
						   "D_PERS_RATES_GRP.  message>" & ex.Message.ToString & "<stacktrace>" & _
						   ex.StackTrace.ToString)
					Throw New ApplicationException(("Error in Internal FromString.  Class>RETSYS " & _
										   "and structure>D_PERS_RATES_GRP.  message>" & _
										   ex.Message.ToString & "<stacktrace>" & _
										   ex.StackTrace.ToString))
				End Try
			End Function

			''' <summary>
			''' Turns each byte into one character with Chr, so byte values above 127 become
			''' characters of the current ANSI code page. A Nothing array instead yields a string of
			''' spaces as wide as the record, 160 characters.
			''' </summary>
			Private Shared Function ByteArrayToString(byteArray As Byte()) As String
				Try
					Dim size As Integer = Marshal.SizeOf(sHPInt)
					' Space(1) is a one-character string, and with Option Strict Off it converts
					' to the Char ' ' that fills the result.
					If byteArray Is Nothing Then Return New String(Space(1), size)

					Dim str As String = ""
					For Each b As Byte In byteArray
						str = str & Chr(b).ToString
					Next
					ByteArrayToString = str

				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>" & _
						   "D_PERS_RATES_GRP.  message>" & ex.Message.ToString & "<stacktrace>" & _
						   ex.StackTrace.ToString)
					Throw New ApplicationException(("Error in ByteArrayToString.  Class>RETSYS and " & _
										   "structure>D_PERS_RATES_GRP.  message>" & _
										   ex.Message.ToString & "<stacktrace>" & _
										   ex.StackTrace.ToString))
				End Try
			End Function

			''' <summary>
			''' Produces UTF-16 little-endian bytes, two per character, so a 160-character record
			''' would give 320 bytes rather than the single-byte layout AsString and FromString work
			''' with.
			''' </summary>
			Private Shared Function StringToByteArray(str As String) As Byte()
				Try
					Return New Text.UnicodeEncoding().GetBytes(str)
				Catch ex As Exception
					MsgBox(("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_RATES_" & _
							"GRP.  message>" & ex.Message.ToString & "<stacktrace>" & _
							ex.StackTrace.ToString))
					Throw New ApplicationException(("Error in StringToByteArray.  Class>RETSYS and " & _
													"structure>D_PERS_RATES_GRP.  message>" & _
													ex.Message.ToString & "<stacktrace>" & _
													ex.StackTrace.ToString))
				End Try
			End Function


		End Structure

#End Region

	End Structure

End Class
