' Converts user printer class records between their in-memory fields and fixed-width record
' strings in two layouts, and exposes this through the IMasterfileRetriever interface. Public
' AsString picks the QDBIStruct or HPStruct layout from the trimmed, upper-cased format name. It
' copies each field into the shared instance of that layout through QSSHPNET conversions, marshals
' that instance to bytes and turns each byte into one character. FromString runs the reverse: it
' marshals an ANSI copy of the string into the shared layout and converts each char array back
' into a new D_USER_PRT_CLASS. D_USER_SEC adds its record fields, a dummy-argument constructor and
' GetSize, which reports the marshaled size of either of its layouts.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.Databases.BATCHWS.BATCHWSGlobals_vb.BATCHWSGlobals
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Reflection
Partial Public Class SYSCTL
	Partial Structure D_USER_PRT_CLASS
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' Fixed-width record layout used for every format name other than QDBI; its field widths
		''' add up to 30+30+4+4+4+20 = 92 marshaled bytes, one per character, and the order of the
		''' fields is the order of the bytes in the record string.
		''' </summary>
		Private Structure HPStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UpcUserId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UpcPrinterClass() As Char
			''' <summary>
			''' The three audit fields are 4 wide here against 8 in QDBIStruct, which is why the two
			''' layouts cannot share a buffer size.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UpcAuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UpcAuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UpcAuditTime() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend UpcMiscFlag() As Char

			''' <summary>
			''' Marshals the current field contents into unmanaged memory, copies those bytes back
			''' into a managed array and hands them to ByteArrayToString, so the result is always
			''' exactly Marshal.SizeOf(Me) characters long, 92 for this layout.
			''' </summary>
			Friend Function AsString() As String
				Try
					'Get Buffer Length
					Dim iBufferLength As Integer = Marshal.SizeOf(Me)

					'Create Byte Array
					Dim buf(Marshal.SizeOf(Me) - 1) As Byte

					'Get String Pointer to Block of memory buf
					Dim ptr As IntPtr = Marshal.AllocHGlobal(iBufferLength)

					'Move Structure to Pointer block of memory buf
					Try
						' The arrays are laid out as fixed blocks of SizeConst bytes each, in
						' declaration order, so UpcUserId fills bytes 0 to 29 and UpcMiscFlag
						' fills bytes 72 to 91.
						Marshal.StructureToPtr(Me, ptr, True)

						'Move Pointer to Byte Array
						Marshal.Copy(ptr, buf, 0, iBufferLength)

						'Free structure information in buffer
					Finally
						' Runs in Finally so the unmanaged block is released even when marshaling
						' or copying throws.
						Marshal.FreeHGlobal(ptr)
					End Try

					Return ByteArrayToString(buf)
				Catch Excp As Exception
					' Every layer shows a modal box before rethrowing, so a failure here reached
					' through the public AsString shows two boxes, and callers only see an
					' ApplicationException whose message carries the original text and stack
					' trace.
					MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' PtrToStructure reads the full 92-byte structure from the ANSI copy of str, so a
			''' shorter str is first padded with spaces to 92 characters.
			''' </summary>
			Friend Function FromString(ByVal str As String) As D_USER_PRT_CLASS.HPStruct
				' A str longer than 92 characters is not cut; only its first 92 ANSI bytes are
				' read into the fields and the rest is ignored.
				Try
					'Get the length of the structure in memory
					Dim iBufferLength As Integer = Marshal.SizeOf(Me)

					'Create Pointer to block of memory
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iBufferLength)))

					'Point Structure to Pointer block of memory
					Dim result As D_USER_PRT_CLASS.HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), D_USER_PRT_CLASS.HPStruct)

					'Free information in buffer
					Marshal.FreeHGlobal(ptr)

					Return result
				Catch Excp As Exception
					MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Turns each byte into one character with Chr, so a 92-byte array gives a 92-character
			''' string; values above 127 map through the current ANSI code page. A Nothing array
			''' yields a string of spaces as long as the shared sHPInt marshals to.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					'Obtenemos la Longitud del Buffer del Structre
					Dim iBufferSize As Integer = Marshal.SizeOf(sHPInt)

					'Alistamos los Blancos para Inicializar
					If byteArray Is Nothing Then Return New String(CChar(Space(1)), iBufferSize)

					'Alitamos las Variables para Copiar el Array de Bytes
					Dim sb As New System.Text.StringBuilder()

					'Convertimos el Array de Bytes a String
					For Each b As Byte In byteArray
						' One character per byte keeps the string position equal to the byte
						' offset in the record, which FromString relies on when it reads the
						' string back.
						sb.Append(Chr(b))
					Next

					Return sb.ToString
				Catch Excp As Exception
					MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Produces UTF-16 bytes, two per character, so 92 characters give 184 bytes; this is
			''' not the one-byte-per-character form AsString and FromString use.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
					Return encoding.GetBytes(str)
				Catch Excp As Exception
					MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
				End Try
			End Function

		End Structure

		''' <summary>
		''' Layout chosen when the format name is QDBI; widths add up to 30+30+8+8+8+20 = 104
		''' marshaled bytes.
		''' </summary>
		Private Structure QDBIStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UpcUserId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UpcPrinterClass() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UpcAuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UpcAuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UpcAuditTime() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend UpcMiscFlag() As Char

			''' <summary>
			''' Same marshal-and-copy path as HPStruct.AsString, giving a string of exactly 104
			''' characters.
			''' </summary>
			Friend Function AsString() As String
				Try
					'Get Buffer Length
					Dim iBufferLength As Integer = Marshal.SizeOf(Me)

					'Create Byte Array
					Dim buf(Marshal.SizeOf(Me) - 1) As Byte

					'Get String Pointer to Block of memory buf
					Dim ptr As IntPtr = Marshal.AllocHGlobal(iBufferLength)

					'Move Structure to Pointer block of memory buf
					Try
						Marshal.StructureToPtr(Me, ptr, True)

						'Move Pointer to Byte Array
						Marshal.Copy(ptr, buf, 0, iBufferLength)

						'Free structure information in buffer
					Finally
						Marshal.FreeHGlobal(ptr)
					End Try

					Return ByteArrayToString(buf)
				Catch Excp As Exception
					MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' PtrToStructure reads the full 104-byte structure from the ANSI copy of str, so a
			''' shorter str is first padded with spaces to 104 characters.
			''' </summary>
			Friend Function FromString(ByVal str As String) As D_USER_PRT_CLASS.QDBIStruct
				' As in HPStruct, only the first 104 ANSI bytes of a longer str are read into the
				' fields.
				Try
					'Get the length of the structure in memory
					Dim iBufferLength As Integer = Marshal.SizeOf(Me)

					'Create Pointer to block of memory
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iBufferLength)))

					'Point Structure to Pointer block of memory
					Dim result As D_USER_PRT_CLASS.QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), D_USER_PRT_CLASS.QDBIStruct)

					'Free information in buffer
					Marshal.FreeHGlobal(ptr)

					Return result
				Catch Excp As Exception
					MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' The Nothing fallback here is sized from the shared sQDBIInt, so it returns 104
			''' spaces instead of 92.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					'Obtenemos la Longitud del Buffer del Structre
					Dim iBufferSize As Integer = Marshal.SizeOf(sQDBIInt)

					'Alistamos los Blancos para Inicializar
					If byteArray Is Nothing Then Return New String(CChar(Space(1)), iBufferSize)

					'Alitamos las Variables para Copiar el Array de Bytes
					Dim sb As New System.Text.StringBuilder()

					'Convertimos el Array de Bytes a String
					For Each b As Byte In byteArray
						sb.Append(Chr(b))
					Next

					Return sb.ToString
				Catch Excp As Exception
					MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Returns UTF-16 bytes, two per character.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
					Return encoding.GetBytes(str)
				Catch Excp As Exception
					MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
				End Try
			End Function

		End Structure

		''' <summary>
		''' Serializes this instance's fields; the format name is matched after Trim and UCase, so
		''' "qdbi " selects the QDBI layout, and every other value, including an empty one, falls to
		''' the HPStruct layout.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
			Select Case System.Convert.ToString(Trim(UCase(DataFormatString)))
				Case "QDBI"
					Try
						' Fills the shared sQDBIInt, so each call overwrites what the previous
						' serialization left there.
						With sQDBIInt
							' Text fields are padded to their width before conversion, so "ABC"
							' becomes ABC plus 27 spaces for the 30-wide field; a Nothing field
							' becomes all spaces, never an empty array.
							If UpcUserId IsNot Nothing Then
								.UpcUserId = CType(QSSHPNET.VBStrToHPStr(UpcUserId.PadRight(30), 30), Char())
							Else
								.UpcUserId = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
							End If

							If UpcPrinterClass IsNot Nothing Then
								.UpcPrinterClass = CType(QSSHPNET.VBStrToHPStr(UpcPrinterClass.PadRight(30), 30), Char())
							Else
								.UpcPrinterClass = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
							End If

							If UpcAuditId IsNot Nothing Then
								.UpcAuditId = CType(QSSHPNET.VBStrToHPStr(UpcAuditId.PadRight(8), 8), Char())
							Else
								.UpcAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
							End If

							' Date and time go through the unsigned-number conversions here, while
							' the HPStruct branch uses the COMP conversions; the two pairs must
							' stay matched with the readers in FromString.
							.UpcAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(UpcAuditDate), Char())
							.UpcAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(UpcAuditTime, 8, 0), Char())

							If UpcMiscFlag IsNot Nothing Then
								.UpcMiscFlag = CType(QSSHPNET.VBStrToHPStr(UpcMiscFlag.PadRight(20), 20), Char())
							Else
								.UpcMiscFlag = CType(QSSHPNET.VBStrToHPStr(Space(20), 20), Char())
							End If

							' The inner AsString turns the filled layout into the 104-character
							' record string.
							Return (sQDBIInt.AsString)
						End With
					Catch Excp As Exception
						MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
						Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
					End Try
				' Fallback for any format name other than QDBI.
				Case Else
					Try
						With sHPInt
							If UpcUserId IsNot Nothing Then
								.UpcUserId = CType(QSSHPNET.VBStrToHPStr(UpcUserId.PadRight(30), 30), Char())
							Else
								.UpcUserId = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
							End If

							If UpcPrinterClass IsNot Nothing Then
								.UpcPrinterClass = CType(QSSHPNET.VBStrToHPStr(UpcPrinterClass.PadRight(30), 30), Char())
							Else
								.UpcPrinterClass = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
							End If

							If UpcAuditId IsNot Nothing Then
								' The audit id is 4 wide in this layout, so values are padded to 4
								' instead of 8.
								.UpcAuditId = CType(QSSHPNET.VBStrToHPStr(UpcAuditId.PadRight(4), 4), Char())
							Else
								.UpcAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
							End If

							' Uses VBDateToCOMP and VarToCOMP, the counterparts of COMPToVBDate
							' and COMPToVar used in FromString.
							.UpcAuditDate = CType(QSSHPNET.VBDateToCOMP(UpcAuditDate), Char())
							.UpcAuditTime = CType(QSSHPNET.VarToCOMP(UpcAuditTime, 8, 0), Char())

							If UpcMiscFlag IsNot Nothing Then
								.UpcMiscFlag = CType(QSSHPNET.VBStrToHPStr(UpcMiscFlag.PadRight(20), 20), Char())
							Else
								.UpcMiscFlag = CType(QSSHPNET.VBStrToHPStr(Space(20), 20), Char())
							End If

							' Produces the 92-character record string.
							Return (sHPInt.AsString)
						End With
					Catch Excp As Exception
						MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
						Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
					End Try
			End Select
		End Function

		''' <summary>
		''' Builds and returns a new record instead of changing this one; only the shared layout
		''' instance is overwritten on the way.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_USER_PRT_CLASS
			Try
				' The string argument is only there because a Structure cannot declare a
				' parameterless constructor; Nothing is passed.
				Dim o As New D_USER_PRT_CLASS(CStr(Nothing))
				Select Case Trim(UCase(DataFormatString))
					Case "QDBI"
						' Parses str into the shared layout first, then reads each char array out
						' of it, so the string must follow the QDBIStruct byte offsets.
						sQDBIInt = sQDBIInt.FromString(str)

						o.UpcUserId = CStr(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UpcUserId)))
						o.UpcPrinterClass = CStr(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UpcPrinterClass)))
						o.UpcAuditId = CStr(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UpcAuditId)))
						' The readers mirror the writers in AsString, so a record written with
						' QDBI must be read with QDBI for the date and time bytes to decode.
						o.UpcAuditDate = CDate(QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.UpcAuditDate)))
						o.UpcAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.UpcAuditTime), 0))
						o.UpcMiscFlag = CStr(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UpcMiscFlag)))

					Case Else
						' Parses str as the 92-character HPStruct layout.
						sHPInt = sHPInt.FromString(str)

						o.UpcUserId = CStr(QSSHPNET.HPStrToVBStr(New String(sHPInt.UpcUserId)))
						o.UpcPrinterClass = CStr(QSSHPNET.HPStrToVBStr(New String(sHPInt.UpcPrinterClass)))
						o.UpcAuditId = CStr(QSSHPNET.HPStrToVBStr(New String(sHPInt.UpcAuditId)))
						o.UpcAuditDate = CDate(QSSHPNET.COMPToVBDate(New String(sHPInt.UpcAuditDate)))
						o.UpcAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.UpcAuditTime), 0))
						o.UpcMiscFlag = CStr(QSSHPNET.HPStrToVBStr(New String(sHPInt.UpcMiscFlag)))

				End Select

				Return (o)
			Catch Excp As Exception
				MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
				Throw New System.ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' Serializes this instance through AsString, with the same format selection.
		''' </summary>
		Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
			Return AsString(DataFormatString)
		End Function

		''' <summary>
		''' Returns a new record parsed by FromString; this instance's fields are left as they were.
		''' </summary>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
			Return FromString(str, DataFormatString)
		End Function

	End Structure
	Partial Structure D_USER_SEC
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		''' <summary>
		''' Tag and ExtraData are only allocated by the constructor below; a default-initialized
		''' D_USER_SEC leaves both Nothing.
		''' </summary>
		Public Tag As Object
		Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
		Public IsDirty As Boolean
		Public UserId2 As String
		Public UserId As String
		Public UrRecType As String
		Public FromVal As String
		Public ToVal As String
		Public AuditId As String
		Public AuditDate As Date
		Public AuditTime As Integer
		Public MiscFlag20 As String
		Public Rfu50 As String
		''' <summary>
		''' Shared by every D_USER_SEC value; GetSize measures these instances and does not depend
		''' on their contents.
		''' </summary>
		Private Shared sHPInt As D_USER_SEC.HPStruct = New D_USER_SEC.HPStruct()
		Private Shared sQDBIInt As D_USER_SEC.QDBIStruct = New D_USER_SEC.QDBIStruct()

		''' <summary>
		''' A Structure cannot declare a parameterless constructor, so this one takes an ignored
		''' argument just so that it can allocate Tag and ExtraData.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
		End Sub

		''' <summary>
		''' Returns the marshaled byte length of the chosen layout, the length a record string of
		''' that format must have.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer


			' The format is trimmed and upper-cased before the comparison, as in AsString. So
			' "qdbi" or " QDBI" returns the QDBI size here too.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					' Marshal.SizeOf is computed from the layout's attributes, so the result is
					' the same for every call.
					GetSize = Marshal.SizeOf(sQDBIInt)
				Catch Excp As Exception
					MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_USER_SEC.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_USER_SEC.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
				End Try
			Else

				Try
					' Any format other than QDBI gets the HPStruct size, matching the fallback
					' used in AsString.
					GetSize = Marshal.SizeOf(sHPInt)
				Catch Excp As Exception
					MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_USER_SEC.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_USER_SEC.  message>" + Excp.Message.ToString + "<stacktrace>" + Excp.StackTrace.ToString)
				End Try
			End If
		End Function

	End Structure

End Class
