' Maps the GODFATHER masterfile record between its public .NET fields and a fixed-width string in
' one of two layouts, QDBI or HP, chosen by a format name. AsString converts each field into a
' private marshallable structure held in a shared field, marshals that structure into unmanaged
' memory, and reads the bytes back as characters. FromString runs the same path in reverse and
' builds a fresh record. Both layouts live in shared fields, so every call overwrites the same
' scratch copy used by all GODFATHER values. LOCATION declares its own record fields and an
' initializing constructor.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

	''' <summary>
	''' Structure for bind reader to masterfile GODFATHER
	''' </summary>
	Public Structure GODFATHER
		Implements IMasterfileRetriever

		''' <summary>
		''' AsString never writes Tag, ExtraData or IsDirty, and FromString never reads them.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean

		''' <summary>
		''' These six fields are the serialized record. Their order matches the field order of
		''' HPStruct and QDBIStruct, which fixes each field's position in the output string.
		''' </summary>
		Public DiNo As String
		Public RecId As String
		Public XxNo As String
		Public AuditId As String
		Public AuditDate As Date
		Public AuditTime As Integer

		''' <summary>
		''' These are shared scratch structures. AsString fills them before marshalling, FromString
		''' replaces them with the parsed copy, and GetSize measures them, so they hold whatever the
		''' latest call on any GODFATHER left behind.
		''' </summary>
		Private Shared sHPInt As HPStruct = New HPStruct()
		Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

		''' <summary>
		''' The argument is never read. A value made with New GODFATHER() leaves Tag and ExtraData
		''' as Nothing; FromString builds its result through this constructor, so the records it
		''' returns have both set.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object()
			ExtraData = New Dictionary(Of String, Object)
		End Sub

		''' <summary>
		''' This is the byte length of one record, at one byte per character under ANSI marshalling.
		''' QDBI is 3+2+4+8+8+8 = 33 and HP is 2+2+4+4+4+4 = 20. The format is compared after the
		''' same Trim and UCase that AsString applies.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			' Any other value, including an empty string, takes the HP branch. A value such as
			' "qdbi " still matches QDBI after normalizing.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					' Marshal.SizeOf measures the declared unmanaged layout, so the result does
					' not depend on what the shared structure currently holds.
					Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
				Catch ex As Exception
					' A message box is shown before rethrowing, and the original exception
					' survives only as text in the new message.
					MsgBox("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			Else
				Try
					Return Marshal.SizeOf(Of HPStruct)(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End If
		End Function

		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			' This is normalized the same way as in GetSize and FromString, so all three agree on
			' which layout a format name selects.
			Dim sDataFormat As String = Trim(UCase(DataFormatString))
			If sDataFormat = "QDBI" Then
				Try
					' Writes into the shared sQDBIInt rather than a local, then marshals it. Each
					' string field is space-padded to its slot width, and Nothing becomes all
					' spaces. PadRight never shortens, so an overlong value reaches the converter
					' at full length.
					With sQDBIInt
						If DiNo IsNot Nothing Then
							' DiNo takes 3 characters here but only 2 in the HP layout; FromString
							' passes these 3 characters to DeflateString with 2.
							.DiNo = CType(QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False), Char())
						Else
							.DiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
						End If
						If RecId IsNot Nothing Then
							.RecId = CType(QSSHPNET.VBStrToHPStr(RecId.PadRight(2), 2), Char())
						Else
							.RecId = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
						End If
						If XxNo IsNot Nothing Then
							.XxNo = CType(QSSHPNET.VBStrToHPStr(XxNo.PadRight(4), 4), Char())
						Else
							.XxNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
						End If
						If AuditId IsNot Nothing Then
							' AuditId occupies 8 characters in QDBI, against 4 in HP.
							.AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
						Else
							.AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
						End If
						' Dates and times have no Nothing check, so a default AuditDate and an
						' AuditTime of 0 are converted as they are. QDBI gives each an 8-character
						' slot.
						.AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
						.AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
					End With
					' Returns one character per marshalled byte, so the string's length equals
					' GetSize("QDBI").
					Return sQDBIInt.AsString()
				Catch ex As Exception
					MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			Else
				Try
					' Follows the same padding rules as the QDBI branch, but with the narrower HP
					' slots: DiNo 2, AuditId 4, and 4 characters each for date and time.
					With sHPInt
						If DiNo IsNot Nothing Then
							.DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
						Else
							.DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
						End If
						If RecId IsNot Nothing Then
							.RecId = CType(QSSHPNET.VBStrToHPStr(RecId.PadRight(2), 2), Char())
						Else
							.RecId = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
						End If
						If XxNo IsNot Nothing Then
							.XxNo = CType(QSSHPNET.VBStrToHPStr(XxNo.PadRight(4), 4), Char())
						Else
							.XxNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
						End If
						If AuditId IsNot Nothing Then
							.AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
						Else
							.AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
						End If
						' The HP layout encodes date and time with the COMP converters instead of
						' the unsigned-number ones used for QDBI.
						.AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
						.AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
					End With
					' The result's length equals GetSize for any format other than QDBI.
					Return sHPInt.AsString()
				Catch ex As Exception
					MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End If
		End Function

		''' <summary>
		''' The result is a new record built through the constructor, so Tag and ExtraData are fresh
		''' and IsDirty is False; nothing is read from Me's own fields. Any format other than QDBI
		''' is parsed as HP.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As GODFATHER
			Try
				Dim locRecord As GODFATHER = New GODFATHER(Nothing)
				Dim sDataFormat As String = Trim(UCase(DataFormatString))
				If sDataFormat = "QDBI" Then
					' The parsed structure replaces the shared scratch copy before its fields are
					' read out.
					sQDBIInt = sQDBIInt.FromString(str)
					' Reverses the 3-character QDBI DiNo slot through DeflateString with width 2.
					locRecord.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
					locRecord.RecId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RecId))
					locRecord.XxNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.XxNo))
					locRecord.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
					locRecord.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
					' CInt narrows the converter's result. A value outside the Integer range
					' throws here and is rewrapped below.
					locRecord.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
				Else
					sHPInt = sHPInt.FromString(str)
					locRecord.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
					locRecord.RecId = QSSHPNET.HPStrToVBStr(New String(sHPInt.RecId))
					locRecord.XxNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.XxNo))
					locRecord.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
					locRecord.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
					locRecord.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
				End If
				Return locRecord
			Catch ex As Exception
				MsgBox("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				Throw New ApplicationException("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
			End Try
		End Function

		''' <summary>
		''' obj is ignored, and the value serialized is always Me.
		''' </summary>
		Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
			Return AsString(DataFormatString)
		End Function

		''' <summary>
		''' The returned GODFATHER is boxed into the interface, so callers receive a copy rather
		''' than Me.
		''' </summary>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			Return FromString(str, DataFormatString)
		End Function

		''' <summary>
		''' Holds the fixed-width HP image of a record. Each char array is marshalled inline at its
		''' SizeConst width, one after another in declaration order, so the offsets are DiNo 0,
		''' RecId 2, XxNo 4, AuditId 8, AuditDate 12 and AuditTime 16.
		''' </summary>
		Private Structure HPStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RecId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend XxNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

			Friend Function AsString() As String

				Try

					Dim sNumBytes As Integer
					sNumBytes = Marshal.SizeOf(Of HPStruct)(Me)

					' The same size sets both the managed buffer and the unmanaged block, so
					' Marshal.Copy moves exactly one record.
					Dim locByteArray(Marshal.SizeOf(Of HPStruct)(Me) - 1) As Byte
					Dim psLocalString As IntPtr = Marshal.AllocHGlobal(sNumBytes)

					Try
						Marshal.StructureToPtr(Of HPStruct)(Me, psLocalString, True)  'make a byte array (pointer to a struct in the heap)
						Marshal.Copy(psLocalString, locByteArray, 0, sNumBytes) 'copy the byte array to a new byte array
					Finally
						' Freed in Finally, so the unmanaged block is released even when
						' StructureToPtr or Copy throws.
						Marshal.FreeHGlobal(psLocalString)
					End Try

					' Each byte becomes one character, so the string is exactly as long as the
					' structure's marshalled size.
					Return ByteArrayToString(locByteArray)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try

			End Function

			''' <summary>
			''' Builds a new HPStruct from the first bytes of str; Me supplies only the type and
			''' size. For a str longer than the layout, only the leading bytes are read.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct

				Try

					Dim sNumBytes As Integer
					sNumBytes = Marshal.SizeOf(Of HPStruct)(Me)

					'Marshal data from an unmanaged block of memory to a newly allocated managed object of the specified type.
					'' http://msdn.microsoft.com/en-us/library/system.runtime.interopservices.marshal.ptrtostructure%28v=vs.80%29.aspx
					Dim psLocalString As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
					' A Nothing str makes StringToHGlobalAnsi return IntPtr.Zero, and
					' PtrToStructure then returns Nothing. The branch below turns that into a
					' default structure whose char arrays are Nothing.
					Dim i As Object = Marshal.PtrToStructure(psLocalString, Me.GetType())
					Dim retStruct As HPStruct
					If i Is Nothing Then
						retStruct = New HPStruct()
					Else
						retStruct = CType(i, HPStruct)
					End If
					' In the Nothing case this frees IntPtr.Zero, which does nothing.
					Marshal.FreeHGlobal(psLocalString)
					Return retStruct
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try

			End Function


			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					' A Nothing array yields a string of spaces as long as one HP record.
					' Otherwise the string's length follows the array, one character per byte.
					Dim locByteArrayLen As Integer = Marshal.SizeOf(Of HPStruct)(sHPInt)
					If byteArray Is Nothing Then
						Return New String(CChar(Space(1)), locByteArrayLen)
					End If
					Dim str As StringBuilder = New StringBuilder()
					For Each itm As Byte In byteArray
						str.Append(Chr(itm))
					Next
					Return str.ToString()
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			''' <summary>
			''' Encodes as UTF-16, two bytes per character, unlike the one character per byte that
			''' AsString produces.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Return New UnicodeEncoding().GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function
		End Structure


		''' <summary>
		''' Holds the QDBI image of the same record, with wider slots. The offsets are DiNo 0, RecId
		''' 3, XxNo 5, AuditId 9, AuditDate 17 and AuditTime 25.
		''' </summary>
		Private Structure QDBIStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RecId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend XxNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

			''' <summary>
			''' Takes the same marshal-and-copy path as HPStruct.AsString, sized for the QDBI
			''' layout.
			''' </summary>
			Friend Function AsString() As String

				Try

					Dim sNumBytes As Integer
					sNumBytes = Marshal.SizeOf(Of QDBIStruct)(Me)

					Dim locByteArray(Marshal.SizeOf(Of QDBIStruct)(Me) - 1) As Byte
					Dim psLocalString As IntPtr = Marshal.AllocHGlobal(sNumBytes)

					Try
						Marshal.StructureToPtr(Of QDBIStruct)(Me, psLocalString, True)  'make a byte array (pointer to a struct in the heap)
						Marshal.Copy(psLocalString, locByteArray, 0, sNumBytes) 'copy the byte array to a new byte array
					Finally
						Marshal.FreeHGlobal(psLocalString)
					End Try

					Return ByteArrayToString(locByteArray)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try

			End Function

			''' <summary>
			''' Follows the same parsing path as HPStruct.FromString, and a Nothing str likewise
			''' yields a default structure with Nothing arrays.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct

				Try

					Dim sNumBytes As Integer
					sNumBytes = Marshal.SizeOf(Of QDBIStruct)(Me)

					'Marshal data from an unmanaged block of memory to a newly allocated managed object of the specified type.
					'' http://msdn.microsoft.com/en-us/library/system.runtime.interopservices.marshal.ptrtostructure%28v=vs.80%29.aspx
					Dim psLocalString As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
					' Reads 33 bytes, so a shorter str is first padded with spaces to 33 characters.
					Dim i As Object = Marshal.PtrToStructure(psLocalString, Me.GetType())
					Dim retStruct As QDBIStruct
					If i Is Nothing Then
						retStruct = New QDBIStruct()
					Else
						retStruct = CType(i, QDBIStruct)
					End If
					Marshal.FreeHGlobal(psLocalString)
					Return retStruct
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try

			End Function


			''' <summary>
			''' As in HPStruct, a Nothing array yields spaces for one full QDBI record.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim locByteArrayLen As Integer = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
					If byteArray Is Nothing Then
						Return New String(CChar(Space(1)), locByteArrayLen)
					End If
					Dim str As StringBuilder = New StringBuilder()
					For Each itm As Byte In byteArray
						str.Append(Chr(itm))
					Next
					Return str.ToString()
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			''' <summary>
			''' This is UTF-16 as well, so a 33-character string would give 66 bytes.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Return New UnicodeEncoding().GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "GODFATHER" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function
		End Structure

	End Structure

	''' <summary>
	''' Structure for bind reader to masterfile LOCATION
	''' </summary>
	Partial Public Structure LOCATION
		Implements IMasterfileRetriever

		''' <summary>
		''' These are the same bookkeeping fields as in GODFATHER, and the constructor below sets up
		''' Tag and ExtraData.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean

		''' <summary>
		''' Until assigned, the string fields are Nothing, the Integer fields are 0 and the Date
		''' fields hold their default value.
		''' </summary>
		Public DiNo As String
		Public No As String
		Public Name As String
		Public NameAbbr As String
		Public UseFlag As String
		Public Filler As String
		Public Contact As String
		Public AreaCode As Integer
		Public PhoneNo As Integer
		Public PhoneExt As String
		Public Street As String
		Public City As String
		Public State As String
		Public ZipCode As String
		Public AuditId As String
		Public AuditDate As Date
		Public AuditTime As Integer
		Public LastAllowableUseDate As Date

		''' <summary>
		''' LOCATION has its own shared scratch fields, separate from GODFATHER's, so the two record
		''' types never overwrite each other's structures.
		''' </summary>
		Private Shared sHPInt As HPStruct = New HPStruct()
		Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

		''' <summary>
		''' As in GODFATHER, the argument is ignored and only Tag and ExtraData are initialized.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object()
			ExtraData = New Dictionary(Of String, Object)
		End Sub

	End Structure

End Class
