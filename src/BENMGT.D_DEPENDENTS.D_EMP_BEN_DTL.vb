' Converts dependent records between fixed-width text and the D_DEPENDENTS structure in two text
' layouts, and declares the D_EMP_BEN_DTL field structure. FromString picks a layout from the
' format name. The matching private layout structure then cuts the text into fixed-size character
' arrays through unmanaged memory. Each array is then turned into a typed D_DEPENDENTS member by
' the HP conversion helpers. The two IMasterfileRetriever members hand interface calls on to
' FromString and AsString. Every method shown that catches an error first shows a message box and
' then throws an ApplicationException built from the message and stack trace.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Partial Public Class BENMGT
Partial Public Structure D_DEPENDENTS : Implements IMasterfileRetriever

	''' <summary>
	''' Builds a new D_DEPENDENTS from one record of text. The layout parse is stored in sHPInt or
	''' sQDBIInt, so that member still holds the last record read after the call returns.
	''' </summary>
	Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_DEPENDENTS
		Try
			Dim sRtn As New D_DEPENDENTS(Nothing)

			' Trim and UCase make the match ignore case and surrounding blanks, so " qdbi "
			' selects the QDBI layout; any value other than QDBI selects the HP layout.
			Select Case Trim(UCase(DataFormatString))
				Case "QDBI"

					' The QDBI record is 145 characters. Its dates and audit time are 8-character
					' fields read with HPUnsignedNumToVar-style helpers, not the 4-character
					' fields that COMPToVBDate reads in the HP branch.
					sQDBIInt = sQDBIInt.FromString(str)
					' BdpDiSsn is 3 characters in this layout but 2 in the HP layout. It goes
					' through DeflateString with a length of 2 and a "0" argument instead of
					' HPStrToVBStr.
					sRtn.BdpDiSsn = DeflateString(CStr(sQDBIInt.BdpDiSsn), 2, "0", True)
					sRtn.BdpSsn = HPStrToVBStr(CStr(sQDBIInt.BdpSsn))
					sRtn.BdpDepSsn = HPStrToVBStr(CStr(sQDBIInt.BdpDepSsn))
					sRtn.BdpName = HPStrToVBStr(CStr(sQDBIInt.BdpName))
					sRtn.BdpSex = HPStrToVBStr(CStr(sQDBIInt.BdpSex))
					sRtn.BdpBirthDate = HPUnsignedNumToVBDate(CStr(sQDBIInt.BdpBirthDate))
					sRtn.BdpRelation = HPStrToVBStr(CStr(sQDBIInt.BdpRelation))
					sRtn.BdpDateStart = HPUnsignedNumToVBDate(CStr(sQDBIInt.BdpDateStart))
					sRtn.BdpDateEnd = HPUnsignedNumToVBDate(CStr(sQDBIInt.BdpDateEnd))
					sRtn.BdpCobra = HPStrToVBStr(CStr(sQDBIInt.BdpCobra))
					sRtn.BdpMiscFlag2 = HPStrToVBStr(CStr(sQDBIInt.BdpMiscFlag2))
					sRtn.BdpOtherCov = HPStrToVBStr(CStr(sQDBIInt.BdpOtherCov))
					sRtn.BdpMiscFlag4 = HPStrToVBStr(CStr(sQDBIInt.BdpMiscFlag4))
					sRtn.BdpMiscFlag5 = HPStrToVBStr(CStr(sQDBIInt.BdpMiscFlag5))
					sRtn.BdpMiscFlag6 = HPStrToVBStr(CStr(sQDBIInt.BdpMiscFlag6))
					sRtn.BdpRfuFlag4 = HPStrToVBStr(CStr(sQDBIInt.BdpRfuFlag4))
					sRtn.BdpAuditDate = HPUnsignedNumToVBDate(CStr(sQDBIInt.BdpAuditDate))
					' CInt throws OverflowException when the value is outside the Integer range
					' and rounds fractions to the nearest even number. Either way, any exception
					' here is rewrapped by the Catch below.
					sRtn.BdpAuditTime = CInt(HPUnsignedNumToVar(CStr(sQDBIInt.BdpAuditTime), 0))
					sRtn.BdpAuditId = HPStrToVBStr(CStr(sQDBIInt.BdpAuditId))
					sRtn.BdpLastName = HPStrToVBStr(CStr(sQDBIInt.BdpLastName))
					sRtn.BdpFirstName = HPStrToVBStr(CStr(sQDBIInt.BdpFirstName))
					sRtn.BdpMidInit = HPStrToVBStr(CStr(sQDBIInt.BdpMidInit))
				' The QDBI layout has no BdpSsn0, BdpDepSsn0 or BdpRfu fields, so in that branch
				' those members keep whatever New D_DEPENDENTS(Nothing) gave them.
				Case Else

					' The HP record is 172 characters. It carries the one-character Ssn0 and
					' DepSsn0 prefixes and a 50-character BdpRfu tail that QDBI lacks.
					sHPInt = sHPInt.FromString(str)
					sRtn.BdpDiSsn = HPStrToVBStr(CStr(sHPInt.BdpDiSsn))
					sRtn.BdpSsn0 = HPStrToVBStr(CStr(sHPInt.BdpSsn0))
					sRtn.BdpSsn = HPStrToVBStr(CStr(sHPInt.BdpSsn))
					sRtn.BdpDepSsn0 = HPStrToVBStr(CStr(sHPInt.BdpDepSsn0))
					sRtn.BdpDepSsn = HPStrToVBStr(CStr(sHPInt.BdpDepSsn))
					sRtn.BdpName = HPStrToVBStr(CStr(sHPInt.BdpName))
					sRtn.BdpSex = HPStrToVBStr(CStr(sHPInt.BdpSex))
					' Each date in this layout is a 4-character field, half the width of the QDBI
					' date, and COMPToVBDate decodes it.
					sRtn.BdpBirthDate = COMPToVBDate(CStr(sHPInt.BdpBirthDate))
					sRtn.BdpRelation = HPStrToVBStr(CStr(sHPInt.BdpRelation))
					sRtn.BdpDateStart = COMPToVBDate(CStr(sHPInt.BdpDateStart))
					sRtn.BdpDateEnd = COMPToVBDate(CStr(sHPInt.BdpDateEnd))
					sRtn.BdpCobra = HPStrToVBStr(CStr(sHPInt.BdpCobra))
					sRtn.BdpMiscFlag2 = HPStrToVBStr(CStr(sHPInt.BdpMiscFlag2))
					sRtn.BdpOtherCov = HPStrToVBStr(CStr(sHPInt.BdpOtherCov))
					sRtn.BdpMiscFlag4 = HPStrToVBStr(CStr(sHPInt.BdpMiscFlag4))
					sRtn.BdpMiscFlag5 = HPStrToVBStr(CStr(sHPInt.BdpMiscFlag5))
					sRtn.BdpMiscFlag6 = HPStrToVBStr(CStr(sHPInt.BdpMiscFlag6))
					sRtn.BdpRfuFlag4 = HPStrToVBStr(CStr(sHPInt.BdpRfuFlag4))
					sRtn.BdpAuditDate = COMPToVBDate(CStr(sHPInt.BdpAuditDate))
					' The audit time is also a 4-character field here, read by COMPToVar with 0 as
					' its second argument before CInt narrows it.
					sRtn.BdpAuditTime = CInt(COMPToVar(CStr(sHPInt.BdpAuditTime), 0))
					sRtn.BdpAuditId = HPStrToVBStr(CStr(sHPInt.BdpAuditId))
					sRtn.BdpLastName = HPStrToVBStr(CStr(sHPInt.BdpLastName))
					sRtn.BdpFirstName = HPStrToVBStr(CStr(sHPInt.BdpFirstName))
					sRtn.BdpMidInit = HPStrToVBStr(CStr(sHPInt.BdpMidInit))
					sRtn.BdpRfu = HPStrToVBStr(CStr(sHPInt.BdpRfu))
			End Select

			Return sRtn

		Catch ex As Exception
			' The message box blocks until dismissed. The exception that follows carries the
			' original message and stack trace only as text.
			MsgBox("Error in Public FromString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			Throw New ApplicationException("Error in Public FromString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
		End Try

	End Function

	''' <summary>
	''' Serialises this structure's own value through AsString for the given format; the obj
	''' argument is not read.
	''' </summary>
	Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
		Return AsString(DataFormatString)
	End Function

	''' <summary>
	''' Returns the parsed structure boxed as IMasterfileRetriever, so callers unbox it to reach the
	''' D_DEPENDENTS fields.
	''' </summary>
	Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
		Return FromString(str, DataFormatString)
	End Function

	''' <summary>
	''' Fixed-width HP layout. Field order and SizeConst values define the record, and the sizes add
	''' up to 172, so inserting, reordering or resizing a field shifts every later field.
	''' </summary>
	Private Structure HPStruct
		''' <summary>
		''' ByValArray with SizeConst makes the marshaller treat each array as an inline block of
		''' exactly that many characters, not as a reference.
		''' </summary>
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>Friend BdpDiSsn() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>Friend BdpSsn0() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)>Friend BdpSsn() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>Friend BdpDepSsn0() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)>Friend BdpDepSsn() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)>Friend BdpName() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>Friend BdpSex() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>Friend BdpBirthDate() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>Friend BdpRelation() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>Friend BdpDateStart() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>Friend BdpDateEnd() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>Friend BdpCobra() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>Friend BdpMiscFlag2() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>Friend BdpOtherCov() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>Friend BdpMiscFlag4() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>Friend BdpMiscFlag5() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>Friend BdpMiscFlag6() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>Friend BdpRfuFlag4() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>Friend BdpAuditDate() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>Friend BdpAuditTime() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>Friend BdpAuditId() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=20)>Friend BdpLastName() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)>Friend BdpFirstName() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>Friend BdpMidInit() As Char
		''' <summary>
		''' BdpRfu is the last 50 characters; it takes the record from 122 to 172.
		''' </summary>
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)>Friend BdpRfu() As Char

		''' <summary>
		''' Turns the current field values back into one record string by marshalling the structure
		''' into unmanaged memory and copying the bytes out.
		''' </summary>
		Friend Function AsString() As String
			Try
				' Marshal.SizeOf gives the unmanaged size of the layout, which sets both the
				' buffer size and the length of the returned string.
				Dim strLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

				Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
				Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(strLen)
				Try
					' StructureToPtr writes each char array inline at its fixed offset, so the
					' byte buffer matches the text layout that FromString reads.
					System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
					System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, strLen)
				Finally
					' The Finally frees the buffer even when StructureToPtr or Copy throws.
					System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
				End Try

				' ByteArrayToString maps one byte to one character, so the result has exactly
				' SizeOf(Me) characters.
				AsString = ByteArrayToString(arr)
			Catch ex As Exception
				MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' Parses one HP record. The text goes into unmanaged ANSI memory, and PtrToStructure then
		''' fills each fixed-size array from consecutive bytes.
		''' </summary>
		Friend Function FromString(ByVal str As String) As HPStruct
			Try

				Dim strLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
				' StringToHGlobalAnsi copies only str's length plus a terminator, while
				' PtrToStructure reads Marshal.SizeOf(Me) bytes, so a shorter str is first
				' padded with spaces to the full record: 172 characters for this layout.
				Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strLen)))

				' PtrToStructure reads only SizeOf(Me) bytes, so characters after position 172 of
				' a longer input are ignored.
				Dim sTemp As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)

				System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

				Return stemp
			Catch ex As Exception
				MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try

		End Function
		''' <summary>
		''' Converts marshalled bytes to a string with one character per byte.
		''' </summary>
		Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
			Try
				' strLen is used only for the Nothing case. For this layout it gives a string of
				' 172 spaces.
				Dim strLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
				If byteArray Is Nothing Then
					' CType of Space(1) to Char yields a single space, repeated strLen times.
					Return New String(CType(Space(1), Char), strLen)
				End If

				Dim myString As New System.Text.StringBuilder


				Dim bt As Byte
				For Each bt In byteArray
					' Chr maps bytes below 128 straight to ASCII. Bytes from 128 to 255 go through
					' the current ANSI code page, so the text can differ between machines with
					' different code pages.
					myString.Append(Chr(bt))
				Next

				ByteArrayToString = myString.ToString()
			Catch ex As Exception
				MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function
		''' <summary>
		''' Encodes with UnicodeEncoding, which is UTF-16 little-endian at two bytes per character,
		''' so a 172-character string gives 344 bytes. ByteArrayToString, by contrast, maps one byte
		''' to one character.
		''' </summary>
		Private Shared Function StringToByteArray(ByVal str As String) As Byte()
			Try
				Dim encoding As New System.Text.UnicodeEncoding()
				Return encoding.GetBytes(str)
			Catch ex As Exception
				MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function
	End Structure
	''' <summary>
	''' Fixed-width QDBI layout. Its sizes add up to 145, and it has no Ssn0, DepSsn0 or Rfu fields.
	''' Field order and SizeConst values must match the incoming text exactly.
	''' </summary>
	Private Structure QDBIStruct
		''' <summary>
		''' BdpDiSsn takes 3 characters here, one more than in HPStruct, so every later QDBI offset
		''' differs from the HP one.
		''' </summary>
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)>Friend BdpDiSsn() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)>Friend BdpSsn() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)>Friend BdpDepSsn() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)>Friend BdpName() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>Friend BdpSex() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>Friend BdpBirthDate() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>Friend BdpRelation() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>Friend BdpDateStart() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>Friend BdpDateEnd() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>Friend BdpCobra() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>Friend BdpMiscFlag2() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>Friend BdpOtherCov() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>Friend BdpMiscFlag4() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>Friend BdpMiscFlag5() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>Friend BdpMiscFlag6() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>Friend BdpRfuFlag4() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>Friend BdpAuditDate() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>Friend BdpAuditTime() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>Friend BdpAuditId() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=20)>Friend BdpLastName() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)>Friend BdpFirstName() As Char
		<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>Friend BdpMidInit() As Char

		''' <summary>
		''' Same marshalling round trip as HPStruct.AsString, producing a 145-character record from
		''' the current field values.
		''' </summary>
		Friend Function AsString() As String
			Try
				Dim strLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

				Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
				Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(strLen)
				Try
					System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
					System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, strLen)
				Finally
					System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
				End Try

				AsString = ByteArrayToString(arr)
			Catch ex As Exception
				MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' Parses one QDBI record into the 145-character layout. Input beyond the first 145 bytes
		''' is not read.
		''' </summary>
		Friend Function FromString(ByVal str As String) As QDBIStruct
			Try

				Dim strLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
				' StringToHGlobalAnsi copies only str's length plus a terminator, while
				' PtrToStructure reads Marshal.SizeOf(Me) bytes, so a shorter str is first
				' padded with spaces to the full record: 145 characters for this layout.
				Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strLen)))

				Dim sTemp As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)

				System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

				Return stemp
			Catch ex As Exception
				MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try

		End Function
		''' <summary>
		''' Same byte-to-character mapping as the HP version; only the Nothing case differs, because
		''' its length comes from the QDBI layout.
		''' </summary>
		Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
			Try
				' For this layout a Nothing array yields 145 spaces.
				Dim strLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
				If byteArray Is Nothing Then
					Return New String(CType(Space(1), Char), strLen)
				End If

				Dim myString As New System.Text.StringBuilder


				Dim bt As Byte
				For Each bt In byteArray
					myString.Append(Chr(bt))
				Next

				ByteArrayToString = myString.ToString()
			Catch ex As Exception
				MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function
		''' <summary>
		''' Returns UTF-16 bytes, two per character, so a 145-character string yields 290 bytes.
		''' </summary>
		Private Shared Function StringToByteArray(ByVal str As String) As Byte()
			Try
				Dim encoding As New System.Text.UnicodeEncoding()
				Return encoding.GetBytes(str)
			Catch ex As Exception
				MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>D_DEPENDENTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function
	End Structure
End Structure

Partial Public Structure D_EMP_BEN_DTL : Implements IMasterfileRetriever

	''' <summary>
	''' Tag and ExtraData are only created by New(dummy). A D_EMP_BEN_DTL declared without New
	''' leaves both as Nothing, because it is a structure.
	''' </summary>
	Public Tag As Object
	''' <summary>
	''' Holds values by string key; the constructor gives each instance its own empty dictionary.
	''' </summary>
	Public ExtraData As Dictionary(Of String, Object)
	Public IsDirty As Boolean
#Region "IAudita"
	''' <summary>
	''' These members are grouped under the IAudita region; in the code shown, each is a plain
	''' public field with no checks.
	''' </summary>
	Public BedDi As String
	Public BedSsn0 As String
	Public BedSsn As String
	Public BedHdrSeq As String
	Public BedAuditDate As Date
	Public BedAuditTime As Integer
	Public BedAuditId As String
#End Region
	Public BedLineNo As String
	Public BedPlan As String
	Public BedLevel As String
	Public BedOverLevel As String
	''' <summary>
	''' Employee and employer amounts are Double, so rounding follows binary floating point.
	''' </summary>
	Public BedEmpeAmount As Double
	Public BedEmpeRule As String
	Public BedEmprAmount As Double
	Public BedEmprRule As String
	Public BedEmpeAmtFlag As String
	Public BedEmprAmtFlag As String
	Public BedFlag1 As String
	Public BedDatePost As Date
	Public BedBenRate As Double
	Public BedIncrement As Integer
	Public BedBenUnits As Double
	Public BedOverUnits As String
	Public BedRfu As String

	''' <summary>
	''' The argument is ignored. The parameter exists because a structure cannot declare its own
	''' parameterless constructor, and this is the only place Tag and ExtraData are created.
	''' </summary>
	Public Sub New(ByVal dummy As String)
		Tag = New Object
		ExtraData = New Dictionary(Of String, Object)
	End Sub

End Structure

End Class
