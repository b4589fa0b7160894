' Holds one deduction class list record and converts it to and from a fixed-width text record in
' one of two layouts. The layout is chosen by a format string: "QDBI", after trimming and
' upper-casing, selects the QDBI layout, and any other value selects the HP layout. AsString
' converts each public field with helper functions into the Char arrays of a shared layout
' structure, which marshals itself to bytes and then to a string. FromString runs the same path
' backwards and decodes each array into a new instance. ObjectToString and StringToObject expose
' this pair through IMasterfileRetriever, and every failure is shown in a message box and then
' rethrown.
#Region "Imports statements"
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
#End Region

Partial Public Class BENMGT
	Partial Public Structure D_DED_CLASS_LIST
		Implements IMasterfileRetriever

		''' <summary>
		''' Tag, ExtraData and IsDirty travel with the record but are written to neither layout, so
		''' they are lost on a round trip through AsString and FromString.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Generic.Dictionary(Of String, Object)
		Public IsDirty As Boolean

#Region "Master Module Declarations - Read/Write"

#Region "D_DED_CLASS_LIST"

#Region "D_DED_CLASS_LIST - Class Defined Properties"
		''' <summary>
		''' Record values as callers see them; Nothing strings are encoded as spaces of the field's
		''' width.
		''' </summary>
		Public BclDist As String
		Public BclVdNo As String
		Public BclDiNo As String
		Public BclClass As String
		Public BclAuditDate As Date
		Public BclAuditTime As Integer
		Public BclAuditId As String
#End Region

#Region "D_DED_CLASS_LIST - Class Defined Shared Variables"
		''' <summary>
		''' There is one copy of each layout structure for all instances, so every AsString and
		''' FromString call overwrites it, and fields a branch does not assign keep whatever an
		''' earlier call left there.
		''' </summary>
		Private Shared sHPInt As HPStruct
		Private Shared sQDBIInt As QDBIStruct

#End Region

#Region "D_DED_CLASS_LIST - Initialize Empty Class"

		''' <summary>
		''' dummy is ignored; the parameter only gives the structure a constructor that sets Tag and
		''' ExtraData, and an instance made by a plain Dim has both left as Nothing.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object()
			ExtraData = New Generic.Dictionary(Of String, Object)
		End Sub
#End Region

#Region "D_DED_CLASS_LIST  - Shared Functions"

#Region "D_DED_CLASS_LIST - Get the size of this structure (basically the len function in VB)"

		''' <summary>
		''' Returns the byte length of one record. The name is trimmed and upper-cased first; any
		''' value other than "QDBI", including Nothing, gives the HP size, which is 2+4+2+2+4+4+4 =
		''' 22 bytes at one byte per Char.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

			If Trim(UCase(DataFormatString)) = "QDBI" Then

				Try
					'Return the size of this structure
					Return Marshal.SizeOf(sQDBIInt)

				Catch e As Exception
					' The message box blocks until dismissed, and the ApplicationException carries
					' the original message and stack trace as text only, with no inner exception.
					MsgBox("Error in GetSizeQDBI.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			Else

				Try
					'Return the size of this structure
					Return Marshal.SizeOf(sHPInt)

				Catch e As Exception
					MsgBox("Error in GetSizeMPE.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try

			End If

		End Function

#End Region

#End Region

#Region "D_DED_CLASS_LIST  - As B12 Functions"

#Region "D_DED_CLASS_LIST  - As B12 Functions - Represent as QDBI"
		''' <summary>
		''' Returns the whole record as one string in the chosen layout; the instance itself is not
		''' changed.
		''' </summary>
		Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			Dim tempType As String = Trim(UCase(DataFormatString))
			If tempType = "QDBI" Then 'If requested to pass back a QDBI string
				Try

					' With on the shared field writes straight into sQDBIInt, which is then
					' marshaled as it stands.
					With sQDBIInt
						If BclDist IsNot Nothing Then
							' District is 3 wide in this layout and 2 in the HP one, so it goes
							' through InflateString rather than VBStrToHPStr.
							.BclDist = CType(InflateString(BclDist.PadRight(3), 3, "0", False), Char())
						Else
							.BclDist = CType(InflateString(Space(3), 3, "0", False), Char())
						End If
						' PadRight only lengthens, so a value longer than the width reaches the
						' converter unchanged; for example "12" becomes "12  " before VBStrToHPStr
						' is called with width 4.
						If BclVdNo IsNot Nothing Then
							.BclVdNo = CType(VBStrToHPStr(BclVdNo.PadRight(4), 4), Char())
						Else
							.BclVdNo = CType(VBStrToHPStr(Space(4), 4), Char())
						End If

						If BclClass IsNot Nothing Then
							.BclClass = CType(VBStrToHPStr(BclClass.PadRight(2), 2), Char())
						Else
							.BclClass = CType(VBStrToHPStr(Space(2), 2), Char())
						End If

						' The audit date and time use the unsigned numeric encoders here; the HP
						' branch uses the COMP encoders, so both fields change form between
						' layouts.
						.BclAuditDate = CType(VBDateToHPUnsignedNum(BclAuditDate), Char())
						.BclAuditTime = CType(VarToHPUnsignedNum(BclAuditTime, 8, 0), Char())

						If BclAuditId IsNot Nothing Then
							.BclAuditId = CType(VBStrToHPStr(BclAuditId.PadRight(8), 8), Char())
						Else
							.BclAuditId = CType(VBStrToHPStr(Space(8), 8), Char())
						End If

						' Only after all fields are assigned is the shared structure turned into
						' its string.
						Return sQDBIInt.AsString
					End With
				Catch e As Exception
					MsgBox("Error in public AsString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
					Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			Else
				Try


					' Widths here follow HPStruct: 2, 4, 2 and 2 for the text fields, 4 for the
					' audit id, and the COMP results for the audit date and time.
					With sHPInt
						If BclDist IsNot Nothing Then
							.BclDist = CType(VBStrToHPStr(BclDist.PadRight(2), 2), Char())
						Else
							.BclDist = CType(VBStrToHPStr(Space(2), 2), Char())
						End If
						If BclVdNo IsNot Nothing Then
							.BclVdNo = CType(VBStrToHPStr(BclVdNo.PadRight(4), 4), Char())
						Else
							.BclVdNo = CType(VBStrToHPStr(Space(4), 4), Char())
						End If

						If BclDiNo IsNot Nothing Then
							.BclDiNo = CType(VBStrToHPStr(BclDiNo.PadRight(2), 2), Char())
						Else
							.BclDiNo = CType(VBStrToHPStr(Space(2), 2), Char())
						End If

						If BclClass IsNot Nothing Then
							.BclClass = CType(VBStrToHPStr(BclClass.PadRight(2), 2), Char())
						Else
							.BclClass = CType(VBStrToHPStr(Space(2), 2), Char())
						End If

						' Each COMP result must fill the 4-Char array declared for its field.
						.BclAuditDate = CType(VBDateToCOMP(BclAuditDate), Char())
						.BclAuditTime = CType(VarToCOMP(BclAuditTime, 6, 0), Char())

						If BclAuditId IsNot Nothing Then
							.BclAuditId = CType(VBStrToHPStr(BclAuditId.PadRight(4), 4), Char())
						Else
							.BclAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
						End If

						' The 22-byte HP record is built from sHPInt in its declared field order.
						Return sHPInt.AsString
					End With
				Catch e As Exception
					MsgBox("Error in public AsString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
					Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End If
		End Function
#End Region


#Region "D_DED_CLASS_LIST  - As B12 Functions - Populate from QDBI string"
		''' <summary>
		''' Parses str in the chosen layout into a new instance; the values in Me are not read.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_DED_CLASS_LIST

			Try
				' A fresh instance is created through the dummy constructor, so the result always
				' has a new Tag and an empty ExtraData, and IsDirty is False.
				Dim retstruct As New D_DED_CLASS_LIST(Nothing)
				Dim tempType As String = Trim(UCase(DataFormatString))
				If tempType = "QDBI" Then 'If requested to pass back a QDBI string
					' Parsing replaces the shared sQDBIInt, and the decoded values are read back
					' from it.
					sQDBIInt = sQDBIInt.FromString(str)
					With sQDBIInt
						' The 3-wide QDBI district goes through DeflateString with width 2, which
						' is the reverse of the InflateString step in AsString.
						retstruct.BclDist = DeflateString(New String(.BclDist), 2, "0", True)
						retstruct.BclVdNo = HPStrToVBStr(New String(.BclVdNo))
						retstruct.BclDiNo = DeflateString(New String(.BclDist), 2, "0", True)
						retstruct.BclClass = HPStrToVBStr(New String(.BclClass))
						retstruct.BclAuditDate = HPUnsignedNumToVBDate(New String(.BclAuditDate))
						' Numeric decoders return a general value, and CInt turns it into the
						' Integer audit time.
						retstruct.BclAuditTime = CInt(HPUnsignedNumToVar(New String(.BclAuditTime), 0))
						retstruct.BclAuditId = HPStrToVBStr(New String(.BclAuditId))
					End With
				Else
					' Parsing replaces the shared sHPInt, and the decoded values are read back
					' from it.
					sHPInt = sHPInt.FromString(str)
					With sHPInt
						retstruct.BclDist = HPStrToVBStr(New String(.BclDist))
						retstruct.BclVdNo = HPStrToVBStr(New String(.BclVdNo))
						retstruct.BclDiNo = HPStrToVBStr(New String(.BclDiNo))
						retstruct.BclClass = HPStrToVBStr(New String(.BclClass))

						' COMP decoding mirrors VBDateToCOMP and VarToCOMP in AsString.
						retstruct.BclAuditDate = COMPToVBDate(New String(.BclAuditDate))
						retstruct.BclAuditTime = CInt(COMPToVar(New String(.BclAuditTime), 0))

						retstruct.BclAuditId = HPStrToVBStr(New String(.BclAuditId))
					End With
				End If
				'Return the populated structure
				Return retstruct

			Catch e As Exception
				MsgBox("Error in Public FromString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
				Throw New ApplicationException("Error in Public FromString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
			End Try

		End Function
#End Region

#Region "D_DED_CLASS_LIST - Object To String As Interface"
		''' <summary>
		''' obj is not used; the text always comes from Me.
		''' </summary>
		Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
			Return AsString(DataFormatString)
		End Function
#End Region

#Region "D_DED_CLASS_LIST - String to Object As Interface"
		''' <summary>
		''' The returned structure is boxed as the interface, so later changes to it do not reach
		''' the caller's variables.
		''' </summary>
		Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			Return FromString(str, DataFormatString)
		End Function
#End Region


#End Region

#Region "D_DED_CLASS_LIST - Private Structures"
		<StructLayout(LayoutKind.Sequential)> _
	   Partial Private Structure HPStruct
			''' <summary>
			''' Byte offsets in the HP record follow this declaration order: district 0–1, VdNo 2–5,
			''' DiNo 6–7, class 8–9, audit date 10–13, audit time 14–17 and audit id 18–21, so
			''' reordering these fields moves data within the record.
			''' </summary>
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend BclDist() As Char
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend BclVdNo() As Char
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend BclDiNo() As Char
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend BclClass() As Char
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend BclAuditDate() As Char
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend BclAuditTime() As Char
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend BclAuditId() As Char

			''' <summary>
			''' Copies this structure into unmanaged memory and back into a managed byte buffer of
			''' the same size, and returns that buffer as a string.
			''' </summary>
			Friend Function AsString() As String
				Try

					'Obtain the size of this structure
					Dim lSize As Integer = Marshal.SizeOf(Me)

					'Create a buffer to receive its entirety
					Dim actual(Marshal.SizeOf(Me) - 1) As Byte

					'Allocate memory to the pointer
					Dim iPtr As IntPtr = Marshal.AllocHGlobal(lSize)

					'Get a pointer to this structure
					Try
						' Each Char is written as a single byte, so the buffer receives the 22
						' record bytes in field order.
						Marshal.StructureToPtr(Me, iPtr, True)

						'Copy the data in the memory section pointed to into the actual buffer
						Marshal.Copy(iPtr, actual, 0, lSize)

						'Free allocated memory
					Finally
						' Finally frees the unmanaged block even when the copy throws.
						Marshal.FreeHGlobal(iPtr)
					End Try

					'We now have the string representation of this structure as a byte array.  To convert to 
					'a string call ByteArrayToString, and then return that string
					Return ByteArrayToString(actual)

				Catch e As Exception
					MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
					Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' str is read as ANSI bytes, and 22 bytes of it form the returned structure, so a
			''' shorter str is first padded with spaces to a full HP record.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				' A string longer than 22 characters is still converted in full, but only its
				' first 22 bytes are read into the structure.
				Try
					'Obtain the size of this structure
					Dim lSize As Integer = Marshal.SizeOf(Me)

					'Allocate the memory
					Dim iPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lSize)))

					'Marshal the pointer from unmanaged to managed memory
					Dim obj As Object = Marshal.PtrToStructure(iPtr, Me.GetType)

					'Return the newly created structure
					Dim retVal As HPStruct = CType(obj, HPStruct)

					'Free allocated memory
					Marshal.FreeHGlobal(iPtr)

					'Return the newly created structure
					Return retVal

				Catch e As Exception
					MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
					Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
		End Structure
#End Region

#End Region

#End Region


	End Structure

End Class
