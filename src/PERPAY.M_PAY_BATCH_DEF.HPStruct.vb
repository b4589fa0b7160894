' Defines two fixed-width character layouts for the same pay batch definition record and converts
' each between its fields and a flat string. AsString marshals the structure into an unmanaged
' buffer, copies those bytes into a managed array and turns every byte into one character, so the
' string is as long as the marshaled size. FromString pads a string to that size, writes it to an
' ANSI buffer and reads a new structure back with PtrToStructure. Both layouts keep the same
' fields in the same order, but HPStruct totals 294 characters and QDBIStruct 335, so a string
' made by one cannot be read by the other. A failure in any of the methods is shown in a message
' box and then thrown again as an ApplicationException.
Partial Public Class PERPAY
#Region "Masterfiles"
	Partial Public Structure M_PAY_BATCH_DEF
		Implements TELTANORNetBase.IMasterfileRetriever
#Region "High performance structures"
		''' <summary>
		''' A Visual Basic structure defaults to sequential layout with ANSI characters, so each
		''' field marshals in declaration order as one byte per character. The widths add up to 294:
		''' 82 for the header fields, 40 for the twenty field numbers, 160 for the twenty field
		''' values and 12 for the audit fields.
		''' </summary>
		Private Structure HPStruct
			''' <summary>
			''' Offsets in the string follow from the widths: PbdRefDist is characters 0-1,
			''' PbdRefYear 2-3, PbdCode 4-7 and PbdSite 8-11, so PbdAcctclass starts at 12.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdRefDist As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdRefYear As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend PbdCode As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend PbdSite As Char()
			''' <summary>
			''' Occupies characters 12 to 51, while QDBIStruct gives this field 50 characters
			''' starting at 15.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=40)> Friend PbdAcctclass As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdRateType As Char()
			''' <summary>
			''' The three rate fields and PbdHoursDay are 4 characters each here but 8 in
			''' QDBIStruct, which accounts for 16 of the 41 characters by which the two layouts
			''' differ.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend PbdRegularRate As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend PbdDegreeRate As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend PbdCertifiedRate As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend PbdHoursDay As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=1)> Friend PbdAllowOveride As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=1)> Friend PbdRfu As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=6)> Friend PbdStatDedProfile As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend PbdPayType As Char()
			''' <summary>
			''' The twenty 2-character field numbers occupy characters 82 to 121, with PbdFieldNo_n
			''' starting at 82 + 2*(n-1); for example, PbdFieldNo_3 starts at 86.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_1 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_2 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_3 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_4 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_5 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_6 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_7 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_8 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_9 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_10 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_11 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_12 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_13 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_14 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_15 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_16 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_17 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_18 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_19 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_20 As Char()
			''' <summary>
			''' The twenty 8-character field values follow at 122 to 281, with PbdFieldValue_n
			''' starting at 122 + 8*(n-1), so PbdFieldValue_20 starts at 274.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_1 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_2 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_3 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_4 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_5 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_6 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_7 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_8 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_9 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_10 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_11 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_12 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_13 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_14 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_15 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_16 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_17 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_18 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_19 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_20 As Char()
			''' <summary>
			''' The audit fields close the record at characters 282 to 293, so 293 is the last index
			''' of a full string.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend PbdAuditId As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend PbdAuditDate As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend PbdAuditTime As Char()

			''' <summary>
			''' Serialises the current field values into 294 characters, one per marshaled byte, in
			''' the form that FromString reads back.
			''' </summary>
			Friend Function AsString() As String
				Try
					' SizeOf on Me boxes the structure and returns its marshaled size rather than
					' its managed size, and both the buffer and the byte array must match that
					' size.
					Dim size As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' Visual Basic sizes an array by its last index, so SizeOf - 1 gives exactly
					' size elements, 294 here.
					Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
					Try
						' Writes each Char array into the buffer as a fixed run of ANSI bytes of
						' its declared width, in field order.
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
						System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
						' On success the unmanaged buffer may be freed only after Copy has read it;
						' when either call throws, the Finally frees it as well. The returned string
						' is built from the managed copy.
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
					End Try
					' arr is always allocated here, so ByteArrayToString never takes its Nothing
					' branch from this call.
					Return ByteArrayToString(arr)
				Catch e As Exception
					' The text holds the class and structure names plus the original message and
					' stack trace. The thrown ApplicationException is built from that text alone,
					' so callers see neither the original exception type nor an inner exception.
					Dim estr As String = "Error in Internal AsString.  Class>" + "PERPAY" + " and structure>" + "M_PAY_BATCH_DEF" + ".  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString
					' MsgBox blocks the calling thread until the user dismisses it, and only then
					' is the exception thrown.
					MsgBox(estr)
					Throw New System.ApplicationException(estr)
				End Try
			End Function

			''' <summary>
			''' Parses a string into a new structure and returns it. Me supplies only the type and
			''' size and is left unchanged. PtrToStructure reads the full structure size from the
			''' converted buffer, so a shorter string is first padded with spaces to the 294
			''' characters that AsString produces.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim size As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' A Nothing input is passed through unpadded, and StringToHGlobalAnsi then
					' returns IntPtr.Zero. With a single-byte ANSI code page each character
					' becomes one byte, and a character the code page lacks is replaced by a
					' best-fit or substitute character. PadRight never shortens a string, so text
					' longer than 294 characters is converted whole but only its first 294 bytes
					' are read.
					Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					' PtrToStructure returns Nothing for a zero pointer, which is the
					' Nothing-input case. Otherwise it builds a new boxed structure and fills each
					' Char array from consecutive slices of the buffer; for example, characters 12
					' to 51 become PbdAcctclass.
					Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
					' A Nothing result becomes the default structure, in which every Char array
					' field is Nothing.
					Dim tmp As HPStruct = If(obj Is Nothing, Nothing, CType(obj, HPStruct))
					' For a Nothing input ptr is IntPtr.Zero, which FreeHGlobal ignores.
					System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
					Return tmp
				Catch e As Exception
					' The handling matches AsString's, but the text names FromString, so the two
					' failures can be told apart.
					Dim estr As String = "Error in Internal FromString.  Class>" + "PERPAY" + " and structure>" + "M_PAY_BATCH_DEF" + ".  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString
					MsgBox(estr)
					Throw New System.ApplicationException(estr)
				End Try
			End Function

			''' <summary>
			''' Turns each byte into one character with Chr, so the string is as long as the array.
			''' Bytes 0 to 127 map to the same ASCII characters, while 128 to 255 are mapped through
			''' the current ANSI code page.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					' size is used only in the Nothing case and comes from the marshaled size of
					' sHPInt, not from the array or from this structure.
					Dim size As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then
						' A Nothing array yields a string of that many spaces instead of an empty
						' string.
						Return New String(CChar(Space(1)), size)
					End If
					Dim sb As New System.Text.StringBuilder
					' Each iteration appends exactly one character; for example, the bytes 65 and
					' 32 give "A" followed by a space.
					For Each b As Byte In byteArray
						sb.Append(Chr(b))
					Next
					Return sb.ToString
				Catch e As Exception
					Dim estr As String = "Error in ByteArrayToString.  Class>" + "PERPAY" + " and structure>" + "M_PAY_BATCH_DEF" + ".  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString
					MsgBox(estr)
					Throw New System.ApplicationException(estr)
				End Try
			End Function

			''' <summary>
			''' UnicodeEncoding produces little-endian UTF-16, two bytes per character, so "AB"
			''' gives the four bytes 65, 0, 66, 0. This is not the one-byte-per-character form that
			''' ByteArrayToString reads. A Nothing string makes GetBytes throw, which surfaces as
			''' the ApplicationException below.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Return (New System.Text.UnicodeEncoding).GetBytes(str)
				Catch e As Exception
					Dim estr As String = "Error in StringToByteArray.  Class>" + "PERPAY" + " and structure>" + "M_PAY_BATCH_DEF" + ".  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString
					MsgBox(estr)
					Throw New System.ApplicationException(estr)
				End Try
			End Function

		End Structure

		Partial Private Structure QDBIStruct
			''' <summary>
			''' Uses the same field names and order as HPStruct with wider fields, 335 characters in
			''' all. PbdRefDist is 3 wide and PbdRefYear 4, so PbdCode starts at 7 rather than 4.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=3)> Friend PbdRefDist As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend PbdRefYear As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend PbdCode As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend PbdSite As Char()
			''' <summary>
			''' Occupies characters 15 to 64, and the header fields end at 111 here against 82 in
			''' HPStruct.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=50)> Friend PbdAcctclass As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdRateType As Char()
			''' <summary>
			''' The three rates and PbdHoursDay are 8 characters each and occupy characters 67 to
			''' 98.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdRegularRate As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdDegreeRate As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdCertifiedRate As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdHoursDay As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=1)> Friend PbdAllowOveride As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=1)> Friend PbdRfu As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=6)> Friend PbdStatDedProfile As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend PbdPayType As Char()
			''' <summary>
			''' The twenty field numbers take characters 111 to 150 and the field values 151 to 310.
			''' These are the same widths as in HPStruct, shifted 29 characters later.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_1 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_2 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_3 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_4 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_5 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_6 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_7 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_8 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_9 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_10 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_11 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_12 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_13 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_14 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_15 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_16 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_17 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_18 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_19 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend PbdFieldNo_20 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_1 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_2 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_3 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_4 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_5 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_6 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_7 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_8 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_9 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_10 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_11 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_12 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_13 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_14 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_15 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_16 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_17 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_18 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_19 As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdFieldValue_20 As Char()
			''' <summary>
			''' The audit fields are 8 characters each here, occupying 311 to 334, against 4 each in
			''' HPStruct.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdAuditId As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdAuditDate As Char()
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend PbdAuditTime As Char()

			''' <summary>
			''' Follows the same steps as HPStruct.AsString but produces a 335-character string,
			''' whose offsets match only QDBIStruct.FromString.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim size As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
						System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
					End Try
					Return ByteArrayToString(arr)
				Catch e As Exception
					' The text is identical to HPStruct's handler and names M_PAY_BATCH_DEF, so
					' only the stack trace shows which nested structure failed.
					Dim estr As String = "Error in Internal AsString.  Class>" + "PERPAY" + " and structure>" + "M_PAY_BATCH_DEF" + ".  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString
					MsgBox(estr)
					Throw New System.ApplicationException(estr)
				End Try
			End Function

			''' <summary>
			''' Me only supplies the type and size here and is left unchanged. A shorter string is
			''' first padded with spaces to 335 characters, because the whole structure size is read
			''' from the converted buffer.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim size As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' As in HPStruct.FromString, a Nothing input passes through unpadded and
					' yields a default structure. Text longer than 335 characters is read only up
					' to 335 bytes.
					Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
					' The cast targets QDBIStruct because PtrToStructure built the boxed value
					' from Me.GetType.
					Dim tmp As QDBIStruct = If(obj Is Nothing, Nothing, CType(obj, QDBIStruct))
					System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
					Return tmp
				Catch e As Exception
					Dim estr As String = "Error in Internal FromString.  Class>" + "PERPAY" + " and structure>" + "M_PAY_BATCH_DEF" + ".  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString
					MsgBox(estr)
					Throw New System.ApplicationException(estr)
				End Try
			End Function

		End Structure
#End Region

	End Structure
#End Region
End Class
