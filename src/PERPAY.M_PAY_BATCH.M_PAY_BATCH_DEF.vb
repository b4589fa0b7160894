' Turns one fixed-width text record of a pay batch into an M_PAY_BATCH value, using one of two
' byte layouts picked by a format name: "QDBI", or the HP layout for any other name. Each nested
' layout structure marshals the record text into fixed-length char arrays through unmanaged
' memory. The public FromString then hands each array to a TELTANORNetBase conversion helper and
' assigns the result to the matching field. The decoded layout is kept in a shared field (sQDBIInt
' or sHPInt), which every call overwrites. M_PAY_BATCH_DEF declares another field set with audit
' fields and its own shared layout instances.
Imports System
Imports System.Collections.Generic
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

	Partial Public Structure M_PAY_BATCH
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		''' <summary>
		''' These dates come from COMPToVBDate on a 4-character HP slot, or from
		''' HPUnsignedNumToVBDate on an 8-character QDBI slot.
		''' </summary>
		Public PbcDateOpen As Date  '	Date Opened
		Public PbcDateClosed As Date  '	Date Closed
		Public PbcDateReleased As Date  '	Date Charts Released
		Public PbcDateProcessed As Date  '	Date Processed
		Public PbcDateMod As Date  '	Date Modified
		''' <summary>
		''' Times are Integer; the value from COMPToVar or HPUnsignedNumToVar (second argument 0) is
		''' converted to Integer on assignment.
		''' </summary>
		Public PbcTimeOpen As Integer  '	Time Opened
		Public PbcTimeClosed As Integer  '	Time Closed
		Public PbcTimeReleased As Integer  '	Time Charts Released
		Public PbcTimeProcessed As Integer  '	Time Processed
		Public PbcTimeMod As Integer  '	Time Modified
		''' <summary>
		''' IDs come through HPStrToVBStr from a 4-character HP slot or an 8-character QDBI slot.
		''' </summary>
		Public PbcIdOpen As String  '	Id Opened
		Public PbcIdClosed As String  '	Id Closed
		Public PbcIdReleased As String  '	Id Charts Released
		Public PbcIdProcessed As String  '	Id Proocessed
		Public PbcIdMod As String  '	Id Modified

		''' <summary>
		''' Byte offsets follow declaration order, so changing a SizeConst or reordering fields
		''' moves every later field. For example, RefDist is 0-1, RefYear 2-3, No 4-7, Desc 8-37,
		''' PaySched 38-43, the payroll pair 44-47, Status 48, Filler 49, and then fifteen 4-byte
		''' slots from 50 to 109.
		''' </summary>
		Private Structure HPStruct
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PbcRefDist() As Char '	Referential Distribution
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PbcRefYear() As Char '	Referential Year
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcNo() As Char '	Batch Number
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Friend PbcDesc() As Char '	Description
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend PbcPaySched() As Char '	Pay Schedule
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PbcPayrollBeg() As Char '	Beginning Payroll
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PbcPayrollEnd() As Char '	Ending Payroll
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend PbcStatus() As Char '	Status 
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend PbcFiller() As Char '	Filler
			''' <summary>
			''' The five dates fill offsets 50-69, the five times 70-89 and the five IDs 90-109.
			''' DateOpen is record characters 51-54 counted from one.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcDateOpen() As Char '	Date Opened
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcDateClosed() As Char '	Date Closed
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcDateReleased() As Char '	Date Charts Released
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcDateProcessed() As Char '	Date Processed
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcDateMod() As Char '	Date Modified
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcTimeOpen() As Char '	Time Opened
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcTimeClosed() As Char '	Time Closed
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcTimeReleased() As Char '	Time Charts Released
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcTimeProcessed() As Char '	Time Processed
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcTimeMod() As Char '	Time Modified
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcIdOpen() As Char '	Id Opened
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcIdClosed() As Char '	Id Closed
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcIdReleased() As Char '	Id Charts Released
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcIdProcessed() As Char '	Id Proocessed
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcIdMod() As Char '	Id Modified
			''' <summary>
			''' Copies the arrays byte-for-byte into a buffer of Marshal.SizeOf bytes, then turns
			''' each byte into one character. The returned string is therefore exactly as long as
			''' the record.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim RecordSize As Integer
					RecordSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					' The unmanaged buffer is released in the Finally block, so it is freed even
					' when StructureToPtr or Copy throws.
					Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(RecordSize)
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myIntPtr, True)
						System.Runtime.InteropServices.Marshal.Copy(myIntPtr, byteArray, 0, RecordSize)
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
					End Try
					' AsString always passes an allocated array here, so the Nothing branch of
					' ByteArrayToString is not reached from this path.
					Return ByteArrayToString(byteArray)
				Catch e As Exception
					' MsgBox is modal, so the error is thrown only after the user dismisses the
					' box. The ApplicationException carries the original message and stack trace
					' only as text; the original exception is not attached as its inner exception.
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Uses Me only for its marshaled size and type, and returns a new value. The caller
			''' decides where to store it; the public FromString writes it back into the shared
			''' field.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim RecordSize As Integer
					RecordSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' StringToHGlobalAnsi writes one byte per character in the system ANSI
					' code page, plus a terminating zero. PtrToStructure then reads exactly
					' Marshal.SizeOf bytes, which is 110 for this layout. A shorter input is
					' first padded with spaces to a full record, and characters past it are
					' ignored.
					Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(RecordSize)))
					' PtrToStructure copies the fixed byte ranges into new managed char arrays, so
					' the result no longer depends on the unmanaged block.
					Dim HPRet As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
					' This is freed only on the success path, after the copy.
					System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
					Return HPRet
				Catch e As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Converts bytes to text one character per byte. A Nothing array instead gives a run
			''' of spaces as long as the HP record.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					Dim iNum As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
					' With the 110-byte HP layout, a Nothing input returns 110 spaces.
					If byteArray Is Nothing Then
						Return New String(CType(Space(1), Char), iNum)
					End If
					Dim sBuilder As New System.Text.StringBuilder
					For Each Bytex As Byte In byteArray
						' Chr maps each byte through the current ANSI code page, so bytes 0-127
						' keep their ASCII value and higher bytes depend on the system code page.
						sBuilder.Append(Chr(Bytex))
					Next
					Return sBuilder.ToString
				Catch e As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Encodes with UnicodeEncoding, which produces two bytes per character. Its output
			''' therefore does not match the one-byte-per-character records that AsString and
			''' FromString use.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As System.Text.Encoding = New System.Text.UnicodeEncoding
					Return encoding.GetBytes(str)
				Catch e As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function

		End Structure

		''' <summary>
		''' QDBI layout offsets: RefDist 0-2, RefYear 3-6, No 7-10, Desc 11-40, PaySched 41-46, the
		''' payroll pair 47-50, Status 51, Filler 52, and then fifteen 8-byte slots from 53 to 172.
		''' </summary>
		Private Structure QDBIStruct
			''' <summary>
			''' RefDist is 3 characters and RefYear 4 here, against 2 and 2 in the HP layout. This
			''' is why these two fields get their own converters in the QDBI branch.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> Friend PbcRefDist() As Char '	Referential Distribution
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcRefYear() As Char '	Referential Year
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PbcNo() As Char '	Batch Number
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Friend PbcDesc() As Char '	Description
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend PbcPaySched() As Char '	Pay Schedule
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PbcPayrollBeg() As Char '	Beginning Payroll
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PbcPayrollEnd() As Char '	Ending Payroll
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend PbcStatus() As Char '	Status 
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend PbcFiller() As Char '	Filler
			''' <summary>
			''' Dates fill offsets 53-92, times 93-132 and IDs 133-172. Each slot is twice the width
			''' of its HP counterpart.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcDateOpen() As Char '	Date Opened
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcDateClosed() As Char '	Date Closed
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcDateReleased() As Char '	Date Charts Released
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcDateProcessed() As Char '	Date Processed
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcDateMod() As Char '	Date Modified
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcTimeOpen() As Char '	Time Opened
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcTimeClosed() As Char '	Time Closed
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcTimeReleased() As Char '	Time Charts Released
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcTimeProcessed() As Char '	Time Processed
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcTimeMod() As Char '	Time Modified
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcIdOpen() As Char '	Id Opened
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcIdClosed() As Char '	Id Closed
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcIdReleased() As Char '	Id Charts Released
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcIdProcessed() As Char '	Id Proocessed
			<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PbcIdMod() As Char '	Id Modified
			''' <summary>
			''' Works like the HP AsString, but the buffer and the returned string are 173 bytes
			''' long.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim RecordSize As Integer
					RecordSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(RecordSize)
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myIntPtr, True)
						System.Runtime.InteropServices.Marshal.Copy(myIntPtr, byteArray, 0, RecordSize)
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
					End Try
					Return ByteArrayToString(byteArray)
				Catch e As Exception
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Returns a new QDBIStruct and leaves Me unchanged. Input shorter than 173 characters
			''' is read with space padding.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim RecordSize As Integer
					RecordSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' This reads the same way as the HP layout, but the record here is 173
					' bytes, so a shorter input is padded with spaces to 173 characters.
					Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(RecordSize)))
					Dim HPRet As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
					System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
					Return HPRet
				Catch e As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					' For this layout, a Nothing input returns 173 spaces, the QDBI record length.
					Dim iNum As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
					If byteArray Is Nothing Then
						Return New String(CType(Space(1), Char), iNum)
					End If
					Dim sBuilder As New System.Text.StringBuilder
					For Each Bytex As Byte In byteArray
						sBuilder.Append(Chr(Bytex))
					Next
					Return sBuilder.ToString
				Catch e As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As System.Text.Encoding = New System.Text.UnicodeEncoding
					Return encoding.GetBytes(str)
				Catch e As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function

		End Structure

		''' <summary>
		''' Builds a new M_PAY_BATCH from the record text; Me is not modified. The chosen layout
		''' first splits the text into fixed slots, and then each slot is converted to its typed
		''' field in declaration order.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PAY_BATCH
			Try
				Dim ret As New M_PAY_BATCH
				' The name is upper-cased and trimmed before matching, so " qdbi " selects the
				' QDBI layout. Every other value, including an empty string or "HP", falls to Case
				' Else.
				Select Case Trim(UCase(DataFormatString))
					Case "QDBI"
						' The decoded record replaces the shared sQDBIInt, so after the call that
						' field holds the last record decoded in this format.
						sQDBIInt = sQDBIInt.FromString(str)
						' The 3-character QDBI distribution is passed to DeflateString with 2, "0"
						' and True. The HP branch instead reads a 2-character slot as plain text.
						ret.PbcRefDist = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.PbcRefDist), 2, "0", True) '	Referential Distribution
						' The 4-character QDBI year goes through QDBIYearToVBStr with "XX" as its
						' second argument. The HP branch reads a 2-character slot as plain text.
						ret.PbcRefYear = LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.PbcRefYear), "XX") '	Referential Year
						ret.PbcNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PbcNo)) '	Batch Number
						ret.PbcDesc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PbcDesc)) '	Description
						ret.PbcPaySched = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PbcPaySched)) '	Pay Schedule
						ret.PbcPayrollBeg = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PbcPayrollBeg)) '	Beginning Payroll
						ret.PbcPayrollEnd = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PbcPayrollEnd)) '	Ending Payroll
						ret.PbcStatus = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PbcStatus)) '	Status 
						ret.PbcFiller = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PbcFiller)) '	Filler
						' Each 8-character slot is converted as an unsigned number to a Date.
						ret.PbcDateOpen = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PbcDateOpen)) '	Date Opened
						ret.PbcDateClosed = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PbcDateClosed)) '	Date Closed
						ret.PbcDateReleased = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PbcDateReleased)) '	Date Charts Released
						ret.PbcDateProcessed = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PbcDateProcessed)) '	Date Processed
						ret.PbcDateMod = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PbcDateMod)) '	Date Modified
						' Each 8-character time slot goes to HPUnsignedNumToVar with 0 as its
						' second argument.
						ret.PbcTimeOpen = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PbcTimeOpen), 0) '	Time Opened
						ret.PbcTimeClosed = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PbcTimeClosed), 0) '	Time Closed
						ret.PbcTimeReleased = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PbcTimeReleased), 0) '	Time Charts Released
						ret.PbcTimeProcessed = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PbcTimeProcessed), 0) '	Time Processed
						ret.PbcTimeMod = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PbcTimeMod), 0) '	Time Modified
						ret.PbcIdOpen = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PbcIdOpen)) '	Id Opened
						ret.PbcIdClosed = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PbcIdClosed)) '	Id Closed
						ret.PbcIdReleased = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PbcIdReleased)) '	Id Charts Released
						ret.PbcIdProcessed = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PbcIdProcessed)) '	Id Proocessed
						ret.PbcIdMod = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PbcIdMod)) '	Id Modified
					Case Else
						' The record is decoded with the 110-byte HP layout and stored in the
						' shared sHPInt, replacing whatever it held before.
						sHPInt = sHPInt.FromString(str)
						' In this layout, RefDist and RefYear are read as plain text like the
						' other string fields.
						ret.PbcRefDist = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PbcRefDist)) '	Referential Distribution
						ret.PbcRefYear = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PbcRefYear)) '	Referential Year
						ret.PbcNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PbcNo)) '	Batch Number
						ret.PbcDesc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PbcDesc)) '	Description
						ret.PbcPaySched = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PbcPaySched)) '	Pay Schedule
						ret.PbcPayrollBeg = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PbcPayrollBeg)) '	Beginning Payroll
						ret.PbcPayrollEnd = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PbcPayrollEnd)) '	Ending Payroll
						ret.PbcStatus = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PbcStatus)) '	Status 
						ret.PbcFiller = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PbcFiller)) '	Filler
						' Each 4-character slot is passed to COMPToVBDate to produce the Date.
						ret.PbcDateOpen = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PbcDateOpen)) '	Date Opened
						ret.PbcDateClosed = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PbcDateClosed)) '	Date Closed
						ret.PbcDateReleased = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PbcDateReleased)) '	Date Charts Released
						ret.PbcDateProcessed = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PbcDateProcessed)) '	Date Processed
						ret.PbcDateMod = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PbcDateMod)) '	Date Modified
						' Each 4-character time slot goes to COMPToVar with 0 as its second
						' argument.
						ret.PbcTimeOpen = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.PbcTimeOpen), 0) '	Time Opened
						ret.PbcTimeClosed = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.PbcTimeClosed), 0) '	Time Closed
						ret.PbcTimeReleased = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.PbcTimeReleased), 0) '	Time Charts Released
						ret.PbcTimeProcessed = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.PbcTimeProcessed), 0) '	Time Processed
						ret.PbcTimeMod = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.PbcTimeMod), 0) '	Time Modified
						ret.PbcIdOpen = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PbcIdOpen)) '	Id Opened
						ret.PbcIdClosed = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PbcIdClosed)) '	Id Closed
						ret.PbcIdReleased = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PbcIdReleased)) '	Id Charts Released
						ret.PbcIdProcessed = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PbcIdProcessed)) '	Id Proocessed
						ret.PbcIdMod = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PbcIdMod)) '	Id Modified
				End Select

				Return ret
			Catch e As Exception
				' Errors from a nested FromString are already ApplicationExceptions shown in a
				' message box. They are caught here again, so the user sees two boxes and the
				' final message wraps the first message's text.
				MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' The obj argument is not used; the text is built from this instance by the AsString
		''' overload that takes a format name.
		''' </summary>
		Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
			Return Me.AsString(DataFormatString)
		End Function
		''' <summary>
		''' Returns the newly decoded value boxed as the interface type, while this instance keeps
		''' its own field values.
		''' </summary>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			Return Me.FromString(str, DataFormatString)
		End Function

	End Structure
	Partial Public Structure M_PAY_BATCH_DEF
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		''' <summary>
		''' These are reference fields, so in a new structure Tag and ExtraData are Nothing until
		''' assigned, and IsDirty is False.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean


		Public PbdRefDist As String '	Referential Distribution
		Public PbdRefYear As String '	Referential Year
		Public PbdCode As String '	Distribution Code
		Public PbdSite As String '	Company Site
		Public PbdAcctclass As String '	Account Class
		Public PbdRateType As String '	Pay Type = "H" or "D"
		''' <summary>
		''' These rates default to 0 in a new structure.
		''' </summary>
		Public PbdRegularRate As Double '	Regular Time Rate
		Public PbdDegreeRate As Double '	Degree Time Rate
		Public PbdCertifiedRate As Double '	Certified Time Rate
		Public PbdHoursDay As Double '	Regular Time Rate
		Public PbdAllowOveride As String '	Allows Rate Override
		Public PbdRfu As String '	Rfu
		Public PbdStatDedProfile As String '	Payroll Deductions
		Public PbdPayType As String '	Pay Type = "C" or "W"



		Public PbdAuditId As String
		''' <summary>
		''' The audit stamp keeps the date as a Date and the time as an Integer, the same split the
		''' batch record uses.
		''' </summary>
		Public PbdAuditDate As Date
		Public PbdAuditTime As Integer

		''' <summary>
		''' There is one instance of each layout, shared by all values of this structure. New leaves
		''' their char arrays as Nothing, but Marshal.SizeOf still reports the full record size from
		''' the SizeConst values.
		''' </summary>
		Private Shared sHPInt As New HPStruct
		Private Shared sQDBIInt As New QDBIStruct


	End Structure

End Class
