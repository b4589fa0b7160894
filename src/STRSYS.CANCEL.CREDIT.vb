' Converts CANCEL records between fixed-width text and the typed CANCEL structure, in one of two
' layouts, QDBI or HP, chosen by a format string. The public FromString first splits the text into
' a private marshaled record (QDBIStruct or HPStruct) kept in a shared field. It then passes each
' raw character field through a helper converter into a typed CANCEL member. Each private record
' maps text to fields by copying it into unmanaged memory and reading it back with Marshal, so the
' order and sizes of its fields fix every byte offset. The IMasterfileRetriever methods delegate
' to AsString and FromString, and CREDIT declares the typed members, shared record fields and
' initializing constructor for its own record.
Imports System.Runtime.InteropServices
Imports LorroZo.QSSNETBase.QSSHPNET
Imports LorroZo.QSSNETBase

Partial Public Class STRSYS

	Partial Public Structure CANCEL
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' Fixed-width HP record. Each field is a Char array marshaled by value at its SizeConst
		''' length and laid out in declaration order with no gaps, so the record text is these
		''' fields end to end. If each Char marshals as one byte, as the padding in FromString
		''' assumes, the fields total 170 characters: RefDiNo at offsets 0-1, RefWhNo at 2-3,
		''' RefYrNo at 4-5 and IsNo at 6-11. Reordering, adding or resizing a field shifts every
		''' later offset.
		''' </summary>
		Private Structure HPStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend RefDiNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend RefWhNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend RefYrNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend IsNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend Zero() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend RefDiNo1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend RefWhNo1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend RefYrNo1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend IsNo1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend LineNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend DiNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend WhNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend YrNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend SkDiNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend SkWhNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend SkYrNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend SkNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend SiDist() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend SiteNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend OrderAmt() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend UnitPrice() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
			Friend Acctclass() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend Surcharge() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend DateStamp() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend DateAdded() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend OprIdAdd() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend TimeStamp() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
			Friend Rfu() As Char


			''' <summary>
			''' Serializes the record by marshaling it into a newly allocated unmanaged buffer of
			''' exactly SizeOf bytes, copying those bytes back into a managed array and turning each
			''' byte into one character. The buffer is released in Finally, so it is freed even when
			''' marshaling throws.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim strSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim ptrStr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(strSize)
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrStr, True)
						System.Runtime.InteropServices.Marshal.Copy(ptrStr, byteArray, 0, strSize)
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrStr)
					End Try
					Return ByteArrayToString(byteArray)
				Catch ex As Exception
					' The error is shown in a message box and then rethrown as an
					' ApplicationException that carries the original message and stack trace as
					' text, not as an inner exception, so callers must read the message to learn
					' the cause.
					MsgBox("Error in Internal AsString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' Builds and returns a new HPStruct from the text rather than changing Me; Me only
			''' supplies the type and the record size.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim lStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' StringToHGlobalAnsi writes one byte per character, and PtrToStructure
					' then reads the full record size from that buffer, so a shorter str is
					' first padded with spaces to a whole HP record of characters.
					Dim bytes As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lStructSize)))
					' PtrToStructure fills the Char arrays from consecutive bytes in field order,
					' so characters 0-1 of str become RefDiNo, 2-3 RefWhNo, 4-5 RefYrNo and 6-11
					' IsNo; characters beyond the record size are never read.
					Dim struc As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(bytes, Me.GetType), HPStruct)
					' The ANSI buffer can be freed here because PtrToStructure has already copied
					' its bytes into the managed arrays of struc.
					System.Runtime.InteropServices.Marshal.FreeHGlobal(bytes)
					Return struc
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' Maps each byte to the character with that code through Chr, so the string has
			''' exactly as many characters as there are bytes, matching the one-byte-per-character
			''' buffer that FromString reads. A Nothing array yields a string of spaces as wide as
			''' the HP record.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					' SizeOf on the shared field measures its type, so the field's current
					' contents do not affect the width.
					Dim structSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then
						Return New String(CChar(Space(1)), structSize)
					End If
					Dim sb As New System.Text.StringBuilder
					For Each b As Byte In byteArray
						sb.Append(Chr(b))
					Next
					Return sb.ToString
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' Encodes str as UTF-16, which gives two bytes per character, so the result is twice
			''' as long as str.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Return (New System.Text.UnicodeEncoding).GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
		End Structure 'HPStruct

		''' <summary>
		''' Fixed-width QDBI record. It is laid out like HPStruct but has wider fields and no Zero,
		''' duplicate reference or Rfu fields; with one byte per Char the fields total 147
		''' characters. RefDiNo is three characters here against two in the HP record, and RefYrNo
		''' is four against two, which is why the public FromString converts these fields instead of
		''' copying them.
		''' </summary>
		Private Structure QDBIStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
			Friend RefDiNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend RefWhNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend RefYrNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend IsNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend LineNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend SkNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend SiteNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			Friend OrderAmt() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			Friend UnitPrice() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
			Friend Acctclass() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			Friend Surcharge() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend DateStamp() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend DateAdded() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend OprIdAdd() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend TimeStamp() As Char


			''' <summary>
			''' Same serialization as HPStruct.AsString, sized to the QDBI record.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim strSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim ptrStr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(strSize)
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrStr, True)
						System.Runtime.InteropServices.Marshal.Copy(ptrStr, byteArray, 0, strSize)
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrStr)
					End Try
					Return ByteArrayToString(byteArray)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' Parses the text into a new QDBIStruct. For example, characters 0-2 become RefDiNo,
			''' 3-4 RefWhNo, 5-8 RefYrNo and 9-14 IsNo.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim lStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' StringToHGlobalAnsi writes one byte per character, and PtrToStructure
					' then reads the full record size from that buffer, so a shorter str is
					' first padded with spaces to a whole QDBI record of characters.
					Dim bytes As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lStructSize)))
					Dim struc As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(bytes, Me.GetType), QDBIStruct)
					System.Runtime.InteropServices.Marshal.FreeHGlobal(bytes)
					Return struc
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' The blank fallback for a Nothing array is as wide as the QDBI record, 147 spaces
			''' under the one-byte-per-character layout.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim structSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
					If byteArray Is Nothing Then
						Return New String(CChar(Space(1)), structSize)
					End If
					Dim sb As New System.Text.StringBuilder
					For Each b As Byte In byteArray
						sb.Append(Chr(b))
					Next
					Return sb.ToString
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' Produces two bytes per character of str.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Return (New System.Text.UnicodeEncoding).GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
		End Structure 'QDBIStruct


		''' <summary>
		''' Parses str in the layout named by DataFormatString into a new CANCEL. The text is first
		''' split into a raw record held in the shared sQDBIInt or sHPInt, and then each raw field
		''' is converted into its typed member. That shared record is overwritten on every call, so
		''' it holds only the latest parse, and all callers on all threads share it.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As CANCEL
			Try
				' Passing Nothing selects the initializing constructor; any member with no source
				' field in the chosen layout keeps the value that constructor leaves.
				Dim struc As New CANCEL(Nothing)
				' Trim and UCase make the test ignore case and surrounding spaces, so " qdbi"
				' selects QDBI; any other value, including an empty one, takes the HP path.
				If Trim(UCase(DataFormatString)) = "QDBI" Then
					sQDBIInt = sQDBIInt.FromString(str)
					' QDBI has a single reference key, so its district, warehouse and year fill
					' every district, warehouse and year member, including the duplicate set and
					' the Di, Sk and Si members below. The three-character district is passed to
					' DeflateString with 2 and "0", matching the two characters the HP record
					' gives these members.
					struc.RefDiNo = DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
					struc.RefWhNo = HPStrToVBStr(New String(sQDBIInt.RefWhNo))
					' The four-character QDBI year goes through QDBIYearToVBStr with "XX", whereas
					' the HP year is a two-character field taken as plain text.
					struc.RefYrNo = QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
					struc.IsNo = HPStrToVBStr(New String(sQDBIInt.IsNo))
					struc.RefDiNo1 = DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
					struc.RefWhNo1 = HPStrToVBStr(New String(sQDBIInt.RefWhNo))
					struc.RefYrNo1 = QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
					struc.IsNo1 = HPStrToVBStr(New String(sQDBIInt.IsNo))
					struc.LineNo = HPStrToVBStr(New String(sQDBIInt.LineNo))
					struc.DiNo = DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
					struc.WhNo = HPStrToVBStr(New String(sQDBIInt.RefWhNo))
					struc.YrNo = QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
					struc.SkDiNo = DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
					struc.SkWhNo = HPStrToVBStr(New String(sQDBIInt.RefWhNo))
					struc.SkYrNo = QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
					' SkNo is read from its own QDBI field, unlike the district, warehouse and
					' year members before it.
					struc.SkNo = HPStrToVBStr(New String(sQDBIInt.SkNo))
					struc.SiDist = DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
					struc.SiteNo = HPStrToVBStr(New String(sQDBIInt.SiteNo))
					' QDBI amounts are 12-character fields read with QDBISignedNumToVar, which is
					' given 2 here and 4 for UnitPrice and Surcharge. The HP path below uses
					' different converters for the same members, so a change to one layout's
					' numbers does not carry over to the other.
					struc.OrderAmt = CDbl(QDBISignedNumToVar(New String(sQDBIInt.OrderAmt), 2))
					struc.UnitPrice = CDbl(QDBISignedNumToVar(New String(sQDBIInt.UnitPrice), 4))
					struc.Acctclass = HPStrToVBStr(New String(sQDBIInt.Acctclass))
					struc.Surcharge = CDbl(QDBISignedNumToVar(New String(sQDBIInt.Surcharge), 4))
					' QDBI dates are 8-character fields read with HPUnsignedNumToVBDate, whereas
					' HP dates are 4-character fields read with COMPToVBDate.
					struc.DateStamp = HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
					struc.DateAdded = HPUnsignedNumToVBDate(New String(sQDBIInt.DateAdded))
					struc.OprIdAdd = HPStrToVBStr(New String(sQDBIInt.OprIdAdd))
					' The CType to Int32 throws an OverflowException if the converted value falls
					' outside the Int32 range, and the Catch below rethrows it as an
					' ApplicationException.
					struc.TimeStamp = CType(HPUnsignedNumToVar(New String(sQDBIInt.TimeStamp), 0), Int32)
				Else
					' HP fields map one to one onto members, each from its own source field,
					' including Zero and Rfu, which QDBI lacks.
					sHPInt = sHPInt.FromString(str)
					struc.RefDiNo = HPStrToVBStr(New String(sHPInt.RefDiNo))
					struc.RefWhNo = HPStrToVBStr(New String(sHPInt.RefWhNo))
					struc.RefYrNo = HPStrToVBStr(New String(sHPInt.RefYrNo))
					struc.IsNo = HPStrToVBStr(New String(sHPInt.IsNo))
					struc.Zero = HPStrToVBStr(New String(sHPInt.Zero))
					struc.RefDiNo1 = HPStrToVBStr(New String(sHPInt.RefDiNo1))
					struc.RefWhNo1 = HPStrToVBStr(New String(sHPInt.RefWhNo1))
					struc.RefYrNo1 = HPStrToVBStr(New String(sHPInt.RefYrNo1))
					struc.IsNo1 = HPStrToVBStr(New String(sHPInt.IsNo1))
					struc.LineNo = HPStrToVBStr(New String(sHPInt.LineNo))
					struc.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
					struc.WhNo = HPStrToVBStr(New String(sHPInt.WhNo))
					struc.YrNo = HPStrToVBStr(New String(sHPInt.YrNo))
					struc.SkDiNo = HPStrToVBStr(New String(sHPInt.SkDiNo))
					struc.SkWhNo = HPStrToVBStr(New String(sHPInt.SkWhNo))
					struc.SkYrNo = HPStrToVBStr(New String(sHPInt.SkYrNo))
					struc.SkNo = HPStrToVBStr(New String(sHPInt.SkNo))
					struc.SiDist = HPStrToVBStr(New String(sHPInt.SiDist))
					struc.SiteNo = HPStrToVBStr(New String(sHPInt.SiteNo))
					' OrderAmt is a 6-character field read with HPUnsignedNumToVar and 0, while
					' UnitPrice and Surcharge are 6-character fields read with COMP3ToVar and 7,
					' 4.
					struc.OrderAmt = CType(HPUnsignedNumToVar(New String(sHPInt.OrderAmt), 0), Double)
					struc.UnitPrice = CDbl(COMP3ToVar(New String(sHPInt.UnitPrice), 7, 4))
					struc.Acctclass = HPStrToVBStr(New String(sHPInt.Acctclass))
					struc.Surcharge = CDbl(COMP3ToVar(New String(sHPInt.Surcharge), 7, 4))
					struc.DateStamp = COMPToVBDate(New String(sHPInt.DateStamp))
					struc.DateAdded = COMPToVBDate(New String(sHPInt.DateAdded))
					struc.OprIdAdd = HPStrToVBStr(New String(sHPInt.OprIdAdd))
					' TimeStamp is narrowed to Int32 just as in the QDBI path, so the same
					' overflow case applies.
					struc.TimeStamp = CType(COMPToVar(New String(sHPInt.TimeStamp), 0), Int32)
					struc.Rfu = HPStrToVBStr(New String(sHPInt.Rfu))
				End If
				Return struc
			Catch ex As Exception
				MsgBox("Error in Public FromString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' Serializes Me, not obj: the obj argument is ignored, so this must be called on the value
		''' to be written.
		''' </summary>
		Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
			Return Me.AsString(DataFormatString)
		End Function

		''' <summary>
		''' Returns a new CANCEL parsed from str and boxed as the interface. Me itself is unchanged,
		''' but the shared raw record is overwritten.
		''' </summary>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
			Return CType(Me.FromString(str, DataFormatString), LorroZo.TELTANORNetBase.IMasterfileRetriever)
		End Function


	End Structure 'CANCEL


	Partial Public Structure CREDIT
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		''' <summary>
		''' Tag and ExtraData are allocated only by the constructor; a CREDIT made with the default
		''' structure initializer leaves them Nothing.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean

		Public RefDiNo As String 'RefNo=006
		Public RefWhNo As String 'RefNo=002
		Public RefYrNo As String 'RefNo=003
		Public IsNo As String 'RefNo=005
		Public Zero As String
		Public RefDiNo1 As String 'RefNo=006
		Public RefWhNo1 As String 'RefNo=002
		Public RefYrNo1 As String 'RefNo=003
		Public IsNo1 As String 'RefNo=005
		Public LineNo As String 'RefNo=054
		Public DiNo As String 'RefNo=006
		Public WhNo As String 'RefNo=002
		Public YrNo As String 'RefNo=003
		Public SkDiNo As String 'RefNo=006
		Public SkWhNo As String 'RefNo=002
		Public SkYrNo As String 'RefNo=003
		Public SkNo As String 'RefNo=005
		Public SiDist As String 'RefNo=006
		Public SiteNo As String 'RefNo=007
		Public OrderAmt As Double 'RefNo=027
		''' <summary>
		''' ArraySize(2) pairs with the constructor's New String(2) {}, which in Visual Basic means
		''' upper bound 2, that is, three elements at indices 0 to 2.
		''' </summary>
		<ArraySize(2)> _
		Public Desc() As String 'RefNo=040
		Public UnitPrice As Double 'RefNo=010
		Public Acctclass As String 'RefNo=039
		Public Surcharge As Double 'RefNo=010
		Public SurchargeFlag As String 'RefNo=001
		Public RestockFeeFlag As String 'RefNo=001
		Public RestockFeeAmt As Double 'RefNo=010
		Public DateStamp As Date 'RefNo=009
		Public DateAdded As Date 'RefNo=009
		Public OprIdAdd As String 'RefNo=011
		Public TimeStamp As Int32
		Public Rfu As String 'RefNo=040

		''' <summary>
		''' Shared scratch records for the CREDIT layouts, one copy per type shared by every CREDIT
		''' value and every thread, so each parse overwrites whatever the previous one left.
		''' </summary>
		Private Shared sHPInt As HPStruct = Nothing
		Private Shared sQDBIInt As QDBIStruct = Nothing

		''' <summary>
		''' Visual Basic structures cannot declare a parameterless constructor, so this one takes a
		''' String that it never reads. Calling it, for example with Nothing, is what allocates Tag,
		''' ExtraData and Desc.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
			' Each of the three elements starts as Nothing.
			Desc = New String(2) {}
		End Sub

	End Structure 'CREDIT


End Class 'STRSYS
