' Translates RCA accumulation records between a typed structure and fixed-width text in one of two
' byte layouts, chosen by a format string: "QDBI" selects one, any other value the HP layout. On
' the way out, AsString converts each public field with a QSSHPNET helper into a shared staging
' structure, marshals that structure into unmanaged memory and maps each byte to one character.
' FromString runs the same path backwards into a fresh record. The IMasterfileRetriever members
' only forward to these two, and the nested QDBIStruct under D_PERS_TRANS carries the same
' marshal-and-copy helpers for its own layout.
Option Strict Off
Imports LorroZo.TELTANORNetBase.QSSHPNET
Partial Public Class RETSYS

	Partial Public Structure D_PERS_TRANS

		Partial Private Structure QDBIStruct
			''' <summary>
			''' Serializes the structure by marshaling it into a temporary unmanaged buffer of
			''' exactly its marshaled size, copying that buffer into a byte array and mapping each
			''' byte to one character, so the string length equals the record size.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim sz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim strPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(sz)
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, strPtr, True)
						System.Runtime.InteropServices.Marshal.Copy(strPtr, byteArray, 0, sz)
					Finally
						' Freeing in Finally releases the unmanaged buffer even when marshaling or
						' the copy throws.
						System.Runtime.InteropServices.Marshal.FreeHGlobal(strPtr)
					End Try
					Return ByteArrayToString(byteArray)
				Catch E As System.Exception
					' Every catch here shows the message and stack trace in a modal box before
					' rethrowing them as an ApplicationException, so a failure halts for the user
					' and still reaches the caller; the original exception is not attached as the
					' inner exception.
					MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Rebuilds a record from text: the string is copied into unmanaged memory as ANSI, one
			''' byte per character, and PtrToStructure reads the fields back from those bytes. The
			''' instance it is called on supplies only its size and type; the result is a new value.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim sz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' Text longer than the record is not trimmed; PtrToStructure reads only the
					' first sz bytes of the buffer, so extra characters are ignored.
					Dim strPtr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
					' PtrToStructure reads the full record size from the ANSI buffer, so a
					' shorter str is first padded with spaces to that many single-byte
					' characters.
					Dim retVal As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(strPtr, Me.GetType()), QDBIStruct)
					System.Runtime.InteropServices.Marshal.FreeHGlobal(strPtr)
					Return retVal
				Catch E As System.Exception
					MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Maps each byte to the character Chr gives for that code, so the string holds one
			''' character per byte; codes above 127 go through the system ANSI code page. A Nothing
			''' array instead yields a string of spaces as long as the shared QDBI staging record.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					Dim sz As Integer
					sz = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
					If (byteArray Is Nothing) Then
						Return New String(CType(Space(1), Char), sz)
					End If
					Dim tempString As String = ""
					Dim byteElement As Byte
					For Each byteElement In byteArray
						tempString += Chr(byteElement).ToString
					Next byteElement
					Return tempString
				Catch E As System.Exception
					MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Encodes as UTF-16 little-endian, two bytes per character, so a 10-character string
			''' gives 20 bytes; this is not the one-byte-per-character form that ByteArrayToString
			''' produces.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim eu As New System.Text.UnicodeEncoding
					Return eu.GetBytes(str)
				Catch E As System.Exception
					MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
				End Try
			End Function

		End Structure

	End Structure

	Partial Public Structure D_RCA_ACCUM
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' Tag and ExtraData hold whatever callers attach; AsString never writes them and
		''' FromString never reads them. IsDirty is likewise left untouched by the conversions here.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Generic.Dictionary(Of String, Object)
		Public IsDirty As Boolean

		''' <summary>
		''' When written, a string field that is Nothing becomes spaces of its layout width; on
		''' reading, every string field passes through HPStrToVBStr or DeflateString.
		''' </summary>
		Public DraDiSsn As String
		Public DraSsn0 As String
		Public DraSsn As String
		Public DraSsn02 As String
		Public DraSsn2 As String
		Public DraRetSystem As String
		Public DraRetAc As String
		Public DraDatePaid As Date
		Public DraPayName As String
		Public DraAmount As Double
		Public DraAuditId As String
		Public DraAuditDate As Date
		Public DraAuditTime As Integer
		Public DraRfu As String

		''' <summary>
		''' Both staging records are Shared, so every D_RCA_ACCUM value uses the same pair, and each
		''' AsString or FromString call overwrites whatever the previous call left in them.
		''' </summary>
		Private Shared sHPInt As New HPStruct
		Private Shared sQDBIInt As New QDBIStruct

		''' <summary>
		''' A Visual Basic structure cannot declare its own parameterless constructor, so this one
		''' takes an unused argument in order to create Tag and ExtraData; a record made with New
		''' D_RCA_ACCUM() leaves both as Nothing.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Generic.Dictionary(Of String, Object)
		End Sub

		''' <summary>
		''' Returns the marshaled length of the chosen staging layout. For the HP layout the field
		''' widths 2, 1, 9, 1, 9, 2, 2, 4, 6, 4, 4, 4, 4 and 8 add up to 60, with one byte per
		''' character as FromString's padding assumes.
		''' </summary>
		Shared Function GetSize(ByVal DataFormatString As String) As Integer

			' As in AsString and FromString, this test trims and uppercases first, so "qdbi" or
			' " QDBI" also selects that size and anything else returns the HP size.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

				Catch E As System.Exception
					MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
				End Try
			Else
				Try
					Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

				Catch E As System.Exception
					MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
				End Try
			End If

		End Function

		''' <summary>
		''' Fills the shared staging record for the chosen layout from this record's fields, then
		''' returns that record's byte-for-byte string. PadRight only lengthens, so a value longer
		''' than its width reaches the converter at full length.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			Dim sDataFmtStrLocal As String = Trim(UCase(DataFormatString))
			' In this layout DraSsn0, DraSsn02, DraSsn2 and DraRfu are not written, DraDiSsn is
			' given width 3 through InflateString rather than 2, and DraAuditId gets width 8
			' rather than 4.
			If sDataFmtStrLocal = "QDBI" Then
				Try
					With sQDBIInt
						If Not IsNothing(Me.DraDiSsn) Then .DraDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Me.DraDiSsn.PadRight(3), 3, "0", False) Else .DraDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
						If Not IsNothing(Me.DraSsn) Then .DraSsn = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraSsn.PadRight(9), 9) Else .DraSsn = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
						If Not IsNothing(Me.DraRetSystem) Then .DraRetSystem = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraRetSystem.PadRight(2), 2) Else .DraRetSystem = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not IsNothing(Me.DraRetAc) Then .DraRetAc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraRetAc.PadRight(2), 2) Else .DraRetAc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
						' Dates and numbers cannot be Nothing, so they go straight to the
						' converters; DraAmount is passed with 5 and 2 in both layouts, and
						' DraAuditTime with 8 and 0.
						.DraDatePaid = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.DraDatePaid)
						If Not IsNothing(Me.DraPayName) Then .DraPayName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraPayName.PadRight(6), 6) Else .DraPayName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
						.DraAmount = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Me.DraAmount, 5, 2)
						If Not IsNothing(Me.DraAuditId) Then .DraAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraAuditId.PadRight(8), 8) Else .DraAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
						.DraAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.DraAuditDate)
						.DraAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.DraAuditTime, 8, 0)
					End With
					' The returned text comes from the nested record's own AsString, which
					' marshals the values just assigned.
					Return sQDBIInt.AsString

				Catch E As System.Exception
					MsgBox("Error in public AsString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
					Throw New System.ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
				End Try
			Else
				Try
					' The HP layout writes all fourteen data fields; assignment order here does
					' not affect the output, because byte offsets come from the declaration order
					' of the HPStruct fields.
					With sHPInt
						If Not IsNothing(Me.DraDiSsn) Then .DraDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraDiSsn.PadRight(2), 2) Else .DraDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not IsNothing(Me.DraSsn0) Then .DraSsn0 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraSsn0.PadRight(1), 1) Else .DraSsn0 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not IsNothing(Me.DraSsn) Then .DraSsn = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraSsn.PadRight(9), 9) Else .DraSsn = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
						If Not IsNothing(Me.DraSsn02) Then .DraSsn02 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraSsn02.PadRight(1), 1) Else .DraSsn02 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not IsNothing(Me.DraSsn2) Then .DraSsn2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraSsn2.PadRight(9), 9) Else .DraSsn2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
						If Not IsNothing(Me.DraRetSystem) Then .DraRetSystem = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraRetSystem.PadRight(2), 2) Else .DraRetSystem = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not IsNothing(Me.DraRetAc) Then .DraRetAc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraRetAc.PadRight(2), 2) Else .DraRetAc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
						' Dates and the amount use the COMP and COMP3 converters here, where the
						' QDBI branch uses the HP unsigned and QDBI signed ones; their HPStruct
						' fields are 4 characters wide.
						.DraDatePaid = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(Me.DraDatePaid)
						If Not IsNothing(Me.DraPayName) Then .DraPayName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraPayName.PadRight(6), 6) Else .DraPayName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
						.DraAmount = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP3(Me.DraAmount, 5, 2)
						If Not IsNothing(Me.DraAuditId) Then .DraAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraAuditId.PadRight(4), 4) Else .DraAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
						.DraAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(Me.DraAuditDate)
						.DraAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Me.DraAuditTime, 8, 0)
						If Not IsNothing(Me.DraRfu) Then .DraRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.DraRfu.PadRight(8), 8) Else .DraRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
					End With

					Return sHPInt.AsString

				Catch E As System.Exception
					MsgBox("Error in public AsString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
					Throw New System.ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
				End Try
			End If
		End Function

		''' <summary>
		''' Builds a new record from text without changing this one, apart from the shared staging
		''' record it refills. The new record starts with fresh Tag and ExtraData, IsDirty False,
		''' and no values carried over from Me.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_RCA_ACCUM
			Try
				Dim rec As New RETSYS.D_RCA_ACCUM(Nothing)
				Dim sDataFmtStrLocal As String = Trim(UCase(DataFormatString))

				If sDataFmtStrLocal = "QDBI" Then

					' The text is unpacked into the shared QDBI staging record, whose char arrays
					' are then read field by field.
					sQDBIInt = sQDBIInt.FromString(str)

					' DraDiSsn is read with DeflateString and width 2, while AsString wrote it
					' with InflateString and width 3; DraSsn0, DraSsn02 and DraRfu are not read in
					' this branch and stay Nothing.
					rec.DraDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.DraDiSsn), 2, "0", True)
					rec.DraSsn = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DraSsn))
					rec.DraSsn2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DraSsn))
					rec.DraRetSystem = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DraRetSystem))
					rec.DraRetAc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DraRetAc))
					rec.DraDatePaid = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DraDatePaid))
					rec.DraPayName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DraPayName))
					' Only the scale 2 is passed when reading the amount here; the HP branch
					' passes both 5 and 2.
					rec.DraAmount = CType(LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DraAmount), 2), Double)
					rec.DraAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DraAuditId))
					rec.DraAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DraAuditDate))
					' With Option Strict Off, the converter's result is converted to the Integer
					' field implicitly at run time.
					rec.DraAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DraAuditTime), 0)
				Else

					' The text replaces the shared HP staging record, and each char array is
					' turned into a string before its converter runs.
					sHPInt = sHPInt.FromString(str)

					rec.DraDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DraDiSsn))
					rec.DraSsn0 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DraSsn0))
					rec.DraSsn = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DraSsn))
					rec.DraSsn02 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DraSsn02))
					rec.DraSsn2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DraSsn2))
					rec.DraRetSystem = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DraRetSystem))
					rec.DraRetAc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DraRetAc))
					rec.DraDatePaid = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.DraDatePaid))
					rec.DraPayName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DraPayName))
					' The converted amount is forced to Double, so a non-numeric result from
					' COMP3ToVar makes CType throw and lands in the catch below.
					rec.DraAmount = CType(LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DraAmount), 5, 2), Double)
					rec.DraAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DraAuditId))
					rec.DraAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.DraAuditDate))
					rec.DraAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.DraAuditTime), 0)
					rec.DraRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DraRfu))
				End If

				Return rec

			Catch E As System.Exception
				MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
				Throw New System.ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' Serializes this record; the obj argument is not read, so the result reflects Me whatever
		''' is passed.
		''' </summary>
		Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
			Return AsString(DataFormatString)
		End Function

		''' <summary>
		''' Casting to the interface boxes the structure, so the caller receives a copy, and later
		''' changes to it do not reach any other copy of the record.
		''' </summary>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
			Return CType(FromString(str, DataFormatString), LorroZo.TELTANORNetBase.IMasterfileRetriever)
		End Function

		Partial Private Structure HPStruct

			''' <summary>
			''' Each ByValArray field has a fixed SizeConst, so fields sit back to back in
			''' declaration order with these widths; changing a SizeConst or reordering fields moves
			''' every later offset and changes GetSize.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DraDiSsn() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DraSsn0() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DraSsn() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DraSsn02() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DraSsn2() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DraRetSystem() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DraRetAc() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DraDatePaid() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend DraPayName() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DraAmount() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DraAuditId() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DraAuditDate() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DraAuditTime() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DraRfu() As Char

			''' <summary>
			''' Follows the same marshal-and-copy path as the QDBI version above, producing one
			''' character per byte of this layout, 60 in all.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim sz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim strPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(sz)
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, strPtr, True)
						System.Runtime.InteropServices.Marshal.Copy(strPtr, byteArray, 0, sz)
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(strPtr)
					End Try
					Return ByteArrayToString(byteArray)
				Catch E As System.Exception
					MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & E.Message.ToString & "<stacktrace>" & E.StackTrace.ToString)
				End Try
			End Function

		End Structure

	End Structure

End Class
