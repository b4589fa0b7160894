' Converts TXLALNC records between typed public fields and fixed-width text in one of two layouts.
' A format string of "QDBI", trimmed and in any case, selects the QDBI layout, and any other value
' selects HP. AsString fills a shared marshaling struct from the fields through QSSHPNET
' conversions, copies it to unmanaged memory and reads it back as one character per byte.
' FromString runs the reverse: it copies the text into unmanaged memory as ANSI, reads a struct
' from it and converts each slot back into a field. TXLAERS nests structs with the same byte-level
' helpers, and each helper reports a failure in a message box before rethrowing it.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


	Partial Public Structure TXLAERS
		Implements IMasterfileRetriever

#Region "Variables"

		Partial Private Structure HPStruct

			''' <summary>
			''' Pads the text with spaces to the struct's marshaled width, copies it to unmanaged
			''' memory as ANSI and reads a new struct from there. Me supplies only the size and
			''' type, so Me itself is left unchanged. Text longer than the width is not cut, but
			''' only the first width bytes are read into the struct.
			''' </summary>
			Friend Function FromString(str As String) As TXLAERS.HPStruct
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					' The If keeps PadRight from being called on Nothing.
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					Dim obj As Object
					Dim newTxlaers As New HPStruct
					obj = Marshal.PtrToStructure(ptr, Me.GetType)
					' PtrToStructure returns Object, and a Nothing result is replaced by a default
					' struct whose arrays are Nothing.
					newTxlaers = If(obj Is Nothing, New HPStruct, CType(obj, HPStruct))
					Marshal.FreeHGlobal(ptr)
					Return newTxlaers
					'  You would next need to convert to your system storage format such as marshaling to local datatypes!! HUGE PAIN.....
				Catch ex As Exception
					' The message box shows the error to the user first. The same text, with the
					' stack trace, is then rethrown as an ApplicationException, so callers still
					' see the failure.
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			''' <summary>
			''' Maps each byte to one character with Chr, so N bytes give an N-character string. For
			''' a Nothing array it returns spaces instead, as many as the marshaled size of the
			''' shared HP struct.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Dim strByteStr As String
				Try
					Dim length As Integer = Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then
						' Space(1) is a one-character string used as the fill character, so this
						' yields length spaces.
						ByteArrayToString = New String(Space(1), length)
						Exit Function
					End If
					Dim stringBuilder As StringBuilder = New StringBuilder()
					For Each instBytebyte As Byte In byteArray
						stringBuilder.Append(Chr(instBytebyte))
					Next
					strByteStr = stringBuilder.ToString
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
				Return strByteStr
			End Function

			''' <summary>
			''' UnicodeEncoding writes UTF-16, two bytes per character, so "AB" gives 4 bytes. That
			''' is twice the one-byte-per-character width the marshaled layouts use.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim enc As UnicodeEncoding = New UnicodeEncoding()
					Return enc.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

		End Structure

		''' <summary>
		''' Fixed-width QDBI text layout. The ByValArray sizes set the offsets: dates at 0..7 and
		''' 8..15, audit id at 16..23, comment at 24..53, and rates at 54..57 and 58..61.
		''' </summary>
		Private Structure QDBIStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxlaersEffDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxlaersAuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxlaersAuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxlaersComment() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlaersEeRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlaersErRate() As Char
			''' <summary>
			''' Copies the struct into unmanaged memory and from there into a byte array of the same
			''' size, then maps each byte to a character, so the text is exactly the marshaled
			''' width. An array field whose length differs from its SizeConst makes StructureToPtr
			''' throw, which lands in the Catch.
			''' </summary>
			Friend Function AsString As String
				Try
					Dim ByteData() As Byte
					Dim size As Integer = Marshal.SizeOf(Me)
					ReDim ByteData(Marshal.SizeOf(Me) - 1)
					Dim Obj As IntPtr = Marshal.AllocHGlobal(size)
					Try
						Marshal.StructureToPtr(Me, Obj, True)
						Marshal.Copy(Obj, ByteData, 0, size)
					Finally
						' Freed in Finally so the unmanaged block is released even when marshaling
						' or copying throws.
						Marshal.FreeHGlobal(Obj)
					End Try
					AsString = ByteArrayToString(ByteData)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			''' <summary>
			''' Same padding and read as the HP version, here to the QDBI width of 62.
			''' </summary>
			Friend Function FromString(str As String) As TXLAERS.QDBIStruct
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					Dim obj As Object
					Dim newTxlaers As New QDBIStruct
					obj = Marshal.PtrToStructure(ptr, Me.GetType)
					newTxlaers = If(obj Is Nothing, New QDBIStruct, CType(obj, QDBIStruct))
					Marshal.FreeHGlobal(ptr)
					Return newTxlaers
					'  You would next need to convert to your system storage format such as marshaling to local datatypes!! HUGE PAIN.....
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Dim strByteStr As String
				Try
					' Only the Nothing case below uses this length.
					Dim length As Integer = Marshal.SizeOf(sQDBIInt)
					If byteArray Is Nothing Then
						ByteArrayToString = New String(Space(1), length)
						Exit Function
					End If
					Dim stringBuilder As StringBuilder = New StringBuilder()
					For Each instBytebyte As Byte In byteArray
						stringBuilder.Append(Chr(instBytebyte))
					Next
					strByteStr = stringBuilder.ToString
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
				Return strByteStr
			End Function

			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim enc As UnicodeEncoding = New UnicodeEncoding()
					Return enc.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

		End Structure

#End Region

	End Structure

	Partial Public Structure TXLALNC
		Implements IMasterfileRetriever

		''' <summary>
		''' Tag, ExtraData and IsDirty live only in memory; neither AsString nor FromString writes
		''' or reads them.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean
		''' <summary>
		''' Each of these six fields maps, in this order, to one slot of both the HP and the QDBI
		''' layouts.
		''' </summary>
		Public TxlalnchEffDate As Date
		Public TxlalnchAuditDate As Date
		Public TxlalnchAuditId As String
		Public TxlalnchComment As String
		Public TxlalnchEeRate As Double
		Public TxlalnchErRate As Double

#Region "Variables"

		''' <summary>
		''' Shared working buffers used by every instance and every call. AsString overwrites each
		''' field of the chosen buffer before marshaling, and FromString replaces it whole, so no
		''' earlier value ends up in a result.
		''' </summary>
		Private Shared sHPInt As New HPStruct
		Private Shared sQDBIInt As New QDBIStruct

		''' <summary>
		''' A Visual Basic structure cannot declare a parameterless constructor, so this overload
		''' with an ignored argument is what creates Tag and ExtraData. New TXLALNC without an
		''' argument leaves both Nothing.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
		End Sub

		''' <summary>
		''' The format text is trimmed and upper-cased here, as AsString and FromString do, so
		''' "QDBI" or "qdbi" gives the QDBI width of 8+8+8+30+4+4 = 62 one-byte characters. Any
		''' other value gives the HP width of 4+4+4+30+2+2 = 46.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					' Marshal.SizeOf measures the struct by its declared layout, not by the
					' contents left in the shared buffer.
					GetSize = Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			Else
				Try
					GetSize = Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End If
		End Function

		''' <summary>
		''' Picks the layout, fills the shared struct from this record's fields and returns its
		''' marshaled text. For HP the text is 46 characters: dates at 0..3 and 4..7, audit id at
		''' 8..11, comment at 12..41, and rates at 42..43 and 44..45.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			Dim strFormat As String = Trim(UCase(DataFormatString))
			If strFormat = "QDBI" Then
				Try
					With sQDBIInt
						.TxlalnchEffDate = CType(QSSHPNET.VBDateToHPUnsignedNum(TxlalnchEffDate), Char())
						.TxlalnchAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(TxlalnchAuditDate), Char())
						' A Nothing audit id is replaced by 8 spaces so the slot still gets a
						' value. A non-Nothing one is padded to 8 first, but PadRight never
						' shortens longer text.
						If TxlalnchAuditId IsNot Nothing Then
							.TxlalnchAuditId = CType(QSSHPNET.VBStrToHPStr(TxlalnchAuditId.PadRight(8), 8), Char())
						Else
							.TxlalnchAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
						End If
						If TxlalnchComment IsNot Nothing Then
							.TxlalnchComment = CType(QSSHPNET.VBStrToHPStr(TxlalnchComment.PadRight(30), 30), Char())
						Else
							.TxlalnchComment = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
						End If
						' Each rate goes through a numeric conversion rather than a text one. The
						' array it yields must be exactly 4 characters long, the SizeConst of
						' these QDBI fields, or marshaling fails.
						.TxlalnchEeRate = CType(QSSHPNET.VarToHPUnsignedNum(TxlalnchEeRate, 0, 4), Char())
						.TxlalnchErRate = CType(QSSHPNET.VarToHPUnsignedNum(TxlalnchErRate, 0, 4), Char())
					End With
					AsString = sQDBIInt.AsString()
				Catch ex As Exception
					MsgBox("Error in public AsString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			Else
				Try
					With sHPInt
						' The HP branch uses the COMP conversions and the narrower widths: 4 for
						' the dates and the audit id, and 2 for each rate.
						.TxlalnchEffDate = CType(QSSHPNET.VBDateToCOMP(TxlalnchEffDate), Char())
						.TxlalnchAuditDate = CType(QSSHPNET.VBDateToCOMP(TxlalnchAuditDate), Char())
						If TxlalnchAuditId IsNot Nothing Then
							.TxlalnchAuditId = CType(QSSHPNET.VBStrToHPStr(TxlalnchAuditId.PadRight(4), 4), Char())
						Else
							.TxlalnchAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
						End If
						If TxlalnchComment IsNot Nothing Then
							.TxlalnchComment = CType(QSSHPNET.VBStrToHPStr(TxlalnchComment.PadRight(30), 30), Char())
						Else
							.TxlalnchComment = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
						End If
						.TxlalnchEeRate = CType(QSSHPNET.VarToCOMP(TxlalnchEeRate, 0, 4), Char())
						.TxlalnchErRate = CType(QSSHPNET.VarToCOMP(TxlalnchErRate, 0, 4), Char())
					End With
					AsString = sHPInt.AsString()
				Catch ex As Exception
					MsgBox("Error in public AsString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End If
		End Function

		''' <summary>
		''' Decodes text into a new record built with the dummy constructor, so its Tag and
		''' ExtraData exist. Me is left unchanged; only the shared struct for the chosen format is
		''' replaced. For example, a 20-character HP input is padded to 46, so the comment slot
		''' 12..41 holds characters 12..19 followed by 22 spaces.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXLALNC
			Try
				Dim newTxlalnc As New TXLALNC(Nothing)
				Dim strFormat As String = Trim(UCase(DataFormatString))
				If strFormat = "QDBI" Then
					' The parsed struct is stored in the shared field. Each slot is then turned
					' into a string with New String and converted on its own.
					sQDBIInt = sQDBIInt.FromString(str)
					newTxlalnc.TxlalnchEffDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxlalnchEffDate))
					newTxlalnc.TxlalnchAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxlalnchAuditDate))
					newTxlalnc.TxlalnchAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxlalnchAuditId))
					newTxlalnc.TxlalnchComment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxlalnchComment))
					' CDbl turns whatever the conversion returns into the Double field.
					newTxlalnc.TxlalnchEeRate = CDbl(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxlalnchEeRate), 4))
					newTxlalnc.TxlalnchErRate = CDbl(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxlalnchErRate), 4))
				Else
					sHPInt = sHPInt.FromString(str)
					newTxlalnc.TxlalnchEffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.TxlalnchEffDate))
					newTxlalnc.TxlalnchAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.TxlalnchAuditDate))
					newTxlalnc.TxlalnchAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxlalnchAuditId))
					newTxlalnc.TxlalnchComment = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxlalnchComment))
					newTxlalnc.TxlalnchEeRate = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.TxlalnchEeRate), 4))
					newTxlalnc.TxlalnchErRate = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.TxlalnchErRate), 4))
				End If
				FromString = newTxlalnc
			Catch ex As Exception
				MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
			End Try
		End Function

		''' <summary>
		''' The obj argument is not read; the text always comes from this instance through AsString.
		''' </summary>
		Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
			Return AsString(DataFormatString)
		End Function

		''' <summary>
		''' The TXLALNC value is boxed to match the interface return type, so callers must cast it
		''' back to reach its fields.
		''' </summary>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			Return FromString(str, DataFormatString)
		End Function

		''' <summary>
		''' Each Char array marshals as one byte per character, so the struct has no padding. Its
		''' offsets are the running sums of the SizeConst values, 4+4+4+30+2+2.
		''' </summary>
		Private Structure HPStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlalnchEffDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlalnchAuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlalnchAuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxlalnchComment() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxlalnchEeRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxlalnchErRate() As Char
			''' <summary>
			''' Produces the 46-character HP text from whatever the field arrays hold now.
			''' </summary>
			Friend Function AsString As String
				Try
					Dim ByteData() As Byte
					Dim size As Integer = Marshal.SizeOf(Me)
					ReDim ByteData(Marshal.SizeOf(Me) - 1)
					Dim Obj As IntPtr = Marshal.AllocHGlobal(size)
					Try
						Marshal.StructureToPtr(Me, Obj, True)
						Marshal.Copy(Obj, ByteData, 0, size)
					Finally
						Marshal.FreeHGlobal(Obj)
					End Try
					AsString = ByteArrayToString(ByteData)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			''' <summary>
			''' The string is copied to unmanaged memory as ANSI, one byte per character, and
			''' PtrToStructure reads a whole layout from it. A shorter input is therefore first padded
			''' with spaces to GetSize characters for the chosen format.
			''' </summary>
			Friend Function FromString(str As String) As TXLALNC.HPStruct
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					Dim obj As Object
					Dim newTxlalnc As New HPStruct
					obj = Marshal.PtrToStructure(ptr, Me.GetType)
					' PtrToStructure returns Object; a Nothing result becomes a default HPStruct
					' whose arrays are Nothing.
					newTxlalnc = If(obj Is Nothing, New HPStruct, CType(obj, HPStruct))
					Marshal.FreeHGlobal(ptr)
					Return newTxlalnc
					'  You would next need to convert to your system storage format such as marshaling to local datatypes!! HUGE PAIN.....
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Dim strByteStr As String
				Try
					' The Nothing branch sizes its spaces from the shared HP buffer, so it returns
					' 46 spaces.
					Dim length As Integer = Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then
						ByteArrayToString = New String(Space(1), length)
						Exit Function
					End If
					Dim stringBuilder As StringBuilder = New StringBuilder()
					For Each instBytebyte As Byte In byteArray
						stringBuilder.Append(Chr(instBytebyte))
					Next
					strByteStr = stringBuilder.ToString
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
				Return strByteStr
			End Function

			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim enc As UnicodeEncoding = New UnicodeEncoding()
					' Two bytes per character here, so a 46-character string would give 92 bytes.
					Return enc.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

		End Structure

		Partial Private Structure QDBIStruct
			''' <summary>
			''' Same widths as the TXLAERS QDBI layout, so the comment again sits at 24..53 and the
			''' rates at 54..61.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxlalnchEffDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxlalnchAuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxlalnchAuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxlalnchComment() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlalnchEeRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlalnchErRate() As Char
		End Structure

#End Region

	End Structure

End Class
