' Fixed-width record layouts and converters for the ADJUSTMENT and BACK_ISSUE structures of
' STRSYS. ADJUSTMENT has two private layouts of the same adjustment fields, an HP one and a QDBI
' one. Each layout can turn itself into a string with one character per marshalled byte (AsString)
' and rebuild itself from such a string (FromString), copying through unmanaged memory both ways.
' BACK_ISSUE keeps its data in ordinary .NET fields and holds one shared instance of each layout,
' which GetSize measures to report the record length for a data format. Each conversion and size
' method shows any exception in a message box and then rethrows it as an ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Text

Partial Public Class STRSYS

#Region " Structures and Private Members "


	Partial Public Structure ADJUSTMENT

		Implements IMasterfileRetriever 'QODS:BASE2:200
		'-----------------------------------------------------------------------------------------------------------------

		Private Structure HPStruct

			''' <summary>
			''' Every field is a fixed-length character array. The marshaller places them in
			''' declaration order with nothing between them, so the declared lengths define the
			''' record: 268 characters in all, including the 39-character Filler. Changing a
			''' SizeConst or reordering fields shifts the position of every later field in the
			''' string.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SkDiNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SkWhNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SkYrNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WhNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AdjQty() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend AdjValue() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStamp() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateAdded() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OprIdAdd() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TimeStamp() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend AdjDescription_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend AdjDescription_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend AdjDescription_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend OffsetWh() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Source() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TfrToNew() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=39)> Friend Filler() As Char


			''' <summary>
			''' Returns the marshalled image of this instance as a string. Its length is the
			''' marshalled size of the structure, and each character holds one byte.
			''' </summary>
			Friend Function AsString() As String
				Try
					' Make sure the string is the minimum of the sizeof the structure or the size of the record. 
					Dim iStructureLength As Integer = Marshal.SizeOf(Me)
					' The buffer size matches iStructureLength, so Marshal.Copy fills it exactly.
					Dim Data(Marshal.SizeOf(Me) - 1) As Byte

					' The unmanaged block lives only for the copy below, and the Finally frees it
					' even when marshalling throws.
					Dim intptr As IntPtr = Marshal.AllocHGlobal(iStructureLength)
					Try
						Marshal.StructureToPtr(Me, intptr, True)
						Marshal.Copy(intptr, Data, 0, iStructureLength)
					Finally
						Marshal.FreeHGlobal(intptr)
					End Try

					' The byte-to-character step runs through ByteArrayToString so that every byte
					' becomes exactly one character, which keeps field positions intact.
					Return ByteArrayToString(Data)

				Catch ex As Exception
					' The box is shown before the rethrow, so a caller that catches the exception
					' still sees the dialog first. The new exception carries only the message and
					' stack trace as text, not the original exception object.
					MsgBox("Error in Internal AsString.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' A shorter str is first padded with spaces to one full record; PtrToStructure reads
			''' the structure's whole marshalled length from the ANSI copy of it.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim iStructureLength As Integer = Marshal.SizeOf(Me)

					' Padding applies only to a shorter string. A longer string is copied whole,
					' but PtrToStructure reads no more than the structure's length, so any extra
					' characters are ignored.
					Dim intptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructureLength)))
					Dim o As Object = Marshal.PtrToStructure(intptr, Me.GetType)
					Dim retval As HPStruct = CType(o, HPStruct)
					' This free is not in a Finally, so it runs only when PtrToStructure and the
					' cast succeed.
					Marshal.FreeHGlobal(intptr)

					Return retval

				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Each byte is converted with Chr, which maps it through the current ANSI code page.
			''' For example, byte 65 becomes "A", and the string length equals the array length.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					' The record length is taken from the shared sHPInt instance. It is used only
					' to size the all-space string returned for a Nothing array.
					Dim ilen As Integer = Marshal.SizeOf(sHPInt)

					' For a Nothing array the result is a blank record rather than an empty
					' string. With 268 marshalled bytes, that would be 268 spaces.
					If byteArray Is Nothing = True Then
						Return New String(CType(Space(1), Char), ilen)
					End If

					Dim str As New System.Text.StringBuilder()

					For Each ch As Byte In byteArray
						str.Append(Chr(ch))
					Next

					Return str.ToString()

				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' UnicodeEncoding yields UTF-16 little-endian, two bytes per character: "AB" becomes
			''' 65,0,66,0. This is not the inverse of ByteArrayToString, which uses one byte per
			''' character.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As New System.Text.UnicodeEncoding()
					Return encoding.GetBytes(str)

				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function


		End Structure 'HPStruct

		''' <summary>
		''' The QDBI layout holds the same adjustment data with wider columns. SkDiNo is 3, SkYrNo
		''' is 4, AdjQty and AdjValue are 12 each, and the four date, time and operator fields are 8
		''' each. It has no DiNo, WhNo or YrNo and no Filler, and its declared lengths total 256
		''' characters.
		''' </summary>
		Private Structure QDBIStruct

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend SkDiNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SkWhNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SkYrNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend AdjQty() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend AdjValue() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateStamp() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateAdded() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdAdd() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TimeStamp() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend AdjDescription_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend AdjDescription_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend AdjDescription_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend OffsetWh() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Source() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TfrToNew() As Char

			''' <summary>
			''' Works the same way as HPStruct.AsString, but over the QDBI field layout, so the
			''' result length follows the QDBI record size.
			''' </summary>
			Friend Function AsString() As String
				Try
					' Make sure the string is the minimum of the sizeof the structure or the size of the record. 
					Dim iStructureLength As Integer = Marshal.SizeOf(Me)
					Dim Data(Marshal.SizeOf(Me) - 1) As Byte

					Dim intptr As IntPtr = Marshal.AllocHGlobal(iStructureLength)
					Try
						Marshal.StructureToPtr(Me, intptr, True)
						Marshal.Copy(intptr, Data, 0, iStructureLength)
					Finally
						Marshal.FreeHGlobal(intptr)
					End Try

					Return ByteArrayToString(Data)

				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim iStructureLength As Integer = Marshal.SizeOf(Me)

					' The string is padded to the QDBI record length before marshalling. A string
					' sized for the HP layout is therefore read against QDBI field boundaries, not
					' HP ones.
					Dim intptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructureLength)))
					Dim o As Object = Marshal.PtrToStructure(intptr, Me.GetType)
					Dim retval As QDBIStruct = CType(o, QDBIStruct)
					Marshal.FreeHGlobal(intptr)

					Return retval

				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function


			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					' The blank-record length comes from the shared sQDBIInt instance, so a
					' Nothing array yields a blank QDBI-length string.
					Dim ilen As Integer = Marshal.SizeOf(sQDBIInt)

					If byteArray Is Nothing = True Then
						Return New String(CType(Space(1), Char), ilen)
					End If

					Dim str As New System.Text.StringBuilder()

					For Each ch As Byte In byteArray
						str.Append(Chr(ch))
					Next

					Return str.ToString()

				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Returns UTF-16 bytes, two per character, so the byte count is twice the string
			''' length. It does not produce the one-byte-per-character form that FromString expects.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As New System.Text.UnicodeEncoding()
					Return encoding.GetBytes(str)

				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>ADJUSTMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function


		End Structure 'QDBIStruct


	End Structure 'ADJUSTMENT

	Partial Public Structure BACK_ISSUE

		Implements IMasterfileRetriever 'QODS:BASE2:200

		''' <summary>
		''' Tag and ExtraData start as Nothing unless the String constructor is used.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		''' <summary>
		''' Nothing in this structure sets IsDirty; it stays at its value from creation or
		''' assignment.
		''' </summary>
		Public IsDirty As Boolean

		Public RefDiNo As String
		Public RefWhNo As String
		Public RefYrNo As String
		Public IsNo As String
		Public Zero As String
		Public RefDiNo1 As String
		Public RefWhNo1 As String
		Public RefYrNo1 As String
		Public IsNo1 As String
		Public LineNo As String
		Public DiNo As String
		Public WhNo As String
		Public YrNo As String
		Public SkDiNo As String
		Public SkWhNo As String
		Public SkYrNo As String
		Public SkNo As String
		Public SiDist As String
		Public SiteNo As String
		Public PlNo As String
		''' <summary>
		''' The amount fields are Doubles, and the dates are Date values instead of the fixed-width
		''' character fields used by the layout structures.
		''' </summary>
		Public OrderAmt As Double
		Public OrderRcv As Double
		Public Desc As String
		Public UnitPrice As Double
		Public Acctclass As String
		Public CfFuNo As String
		Public Surcharge As Double
		Public CreditAmt As Double
		Public CancelAmt As Double
		Public Status As String
		Public DateStamp As Date
		Public DateAdded As Date
		Public DateChged As Date
		Public OprIdAdd As String
		Public OprIdChg As String
		Public TimeStamp As Integer
		Public RfuData As String

		''' <summary>
		''' Both shared instances exist only to be measured by Marshal.SizeOf. Their field contents
		''' are never read here, so one copy serves every BACK_ISSUE value.
		''' </summary>
		Private Shared sHPInt As HPStruct = New HPStruct()
		Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

		''' <summary>
		''' ctor that creates the extradata collection
		''' </summary>
		''' <param name="dummy">Note that dummy parameter is used only to 
		''' distinguish this from the default ctor. It is not used at all</param>
		Public Sub New(ByVal dummy As String)
			' Me.New() first resets every field to its default (Nothing, 0 or the minimum Date).
			' Only Tag and ExtraData are then allocated, so the new instance can use ExtraData
			' without a null check.
			Me.New()
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
		End Sub
		''' <summary>
		''' Return the record length of this structure for the given data format
		''' </summary>
		''' <param name="DataFormatString">"QDBI" (trimmed, any case) for the QDBI layout; any other value for the HP layout</param>
		Public Shared Function GetSize(DataFormatString As String) As Integer
			' The format test trims and upper-cases the input, so " qdbi " also selects the QDBI
			' size. An empty string or Nothing falls through to the HP size.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					' The size is fixed by the QDBI field declarations, so repeated calls always
					' return the same value.
					Return Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				Try
					' The message text names this branch MPE, although the size measured is that
					' of the HP layout.
					Return Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If

		End Function

	End Structure 'BACK_ISSUE

#End Region

End Class 'STRSYS
