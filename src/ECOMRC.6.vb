' Defines two fixed-width ANSI record layouts for the supplier cross-reference, HP and QDBI, each
' converting between one flat string and its marshalled fields, plus a size lookup for the user
' cross-reference. AsString writes a layout into unmanaged memory and reads the bytes back as one
' character apiece. FromString does the reverse: it makes a padded ANSI copy of a string and reads
' the structure from it. The layouts differ in fields and widths, so a record must be parsed with
' the layout it was written in. Every failure shows a message box and then rethrows as
' ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase, LorroZo.TELTANORNetShared

Partial Public Class ECOMRC

#Region "Securities Rec Layouts"

	Partial Public Structure D_ECOM_SUP_XREF
		Implements IMasterfileRetriever

		''' <summary>
		''' Sequential with Pack 1 lays the fields end to end with no padding, so each sits at a
		''' fixed offset in the 138-byte record: EcsxId 0-7, EcsxId2 8-15, EcsxSupplier 16-55,
		''' EcsxDist 56-57, EcsxDiNo 58-59, EcsxVeNo 60-65, the ten one-char flags 66-75, EcsxRfu
		''' 76-125 and the three audit fields 126-137. Reordering or resizing any field shifts every
		''' later offset.
		''' </summary>
		<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
		Private Structure HPStruct
			''' <summary>
			''' Each SizeConst is the field's width in bytes, because CharSet Ansi marshals one char
			''' to one byte.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcsxId() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcsxId2() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend EcsxSupplier() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcsxDist() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcsxDiNo() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EcsxVeNo() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxSupActiveFlag() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxUpdateVeFlag() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag3Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag4Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag5Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag6Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag7Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag8Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag9Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag10Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend EcsxRfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcsxAuditId() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcsxAuditDate() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcsxAuditTime() As Char

			Friend Function AsString() As String
				Try
					' The record is marshalled into a block of exactly SizeOf bytes and copied out
					' whole, so the returned string has one character per byte, 138 in all.
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim arr(Marshal.SizeOf(Me) - 1) As Byte
					Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

					Try
						Marshal.StructureToPtr(Me, ptr, True)
						Marshal.Copy(ptr, arr, 0, size)
					Finally
						' Freeing in Finally releases the block even when StructureToPtr or Copy
						' throws.
						Marshal.FreeHGlobal(ptr)
					End Try

					Return ByteArrayToString(arr)
				Catch ex As Exception
					' The original exception survives only as text in this message; it is not
					' attached as the InnerException of the rethrown one.
					MsgBox("Error in Internal AsString.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function


			''' <summary>
			''' Me supplies only the layout type and is not changed; a new record is returned. The
			''' string is converted to ANSI, one byte per char, and a shorter one is padded with
			''' spaces to a full 138-character record.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					' Padding a short string keeps PtrToStructure from reading past the end of the
					' ANSI copy; a longer string is passed whole and only its first 138 bytes are
					' read.
					Dim pnt As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing OrElse str.Length >= size, str, str.PadRight(size)))
					Dim entry As HPStruct = DirectCast(Marshal.PtrToStructure(pnt, [GetType]()), HPStruct)
					' PtrToStructure has already built entry's managed arrays from the block, so
					' freeing the block here leaves entry intact.
					Marshal.FreeHGlobal(pnt)

					Return entry


				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try

					' len, the marshalled size of the shared HP instance, only sets how many
					' spaces a Nothing input yields.
					Dim len As Integer = Marshal.SizeOf(ECOMRC.D_ECOM_SUP_XREF.sHPInt)
					If byteArray Is Nothing Then
						Return New String(Space(1), len)
					End If
					Dim ret As String = ""
					' Chr turns each byte into exactly one character, so the string length equals
					' the byte count; for example, byte 65 becomes "A".
					For Each b As Byte In byteArray
						ret += Chr(b).ToString()
					Next
					Return ret
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					' UnicodeEncoding yields UTF-16 little-endian, two bytes per character, unlike
					' the one byte per character that AsString and FromString use.
					Return New UnicodeEncoding().GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
		End Structure

		''' <summary>
		''' Same packing rule as HPStruct, giving a 141-byte record: EcsxId 0-7, EcsxSupplier 8-47,
		''' EcsxDist 48-50, EcsxVeNo 51-56, the flags 57-66, EcsxRfu 67-116 and the 8-byte audit
		''' fields 117-140. There is no EcsxId2 or EcsxDiNo, so every field after EcsxId sits at a
		''' different offset than in HP.
		''' </summary>
		<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
		Private Structure QDBIStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcsxId() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend EcsxSupplier() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend EcsxDist() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EcsxVeNo() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxSupActiveFlag() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxUpdateVeFlag() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag3Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag4Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag5Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag6Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag7Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag8Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag9Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcsxFlag10Rfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend EcsxRfu() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcsxAuditId() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcsxAuditDate() As Char

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcsxAuditTime() As Char

			Friend Function AsString() As String
				Try
					' Same conversion as the HP AsString, here yielding 141 characters.
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim arr(Marshal.SizeOf(Me) - 1) As Byte
					Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

					Try
						Marshal.StructureToPtr(Me, ptr, True)
						Marshal.Copy(ptr, arr, 0, size)
					Finally
						Marshal.FreeHGlobal(ptr)
					End Try

					Return ByteArrayToString(arr)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try

			End Function

			''' <summary>
			''' A shorter string is padded with spaces to a full 141-character record in this
			''' layout.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try

					Dim size As Integer = Marshal.SizeOf(Me)
					' PadRight leaves a string of 141 or more characters unchanged, so only short
					' input is padded, and PtrToStructure ignores anything past the record size.
					Dim pnt As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					Dim entry As QDBIStruct = DirectCast(Marshal.PtrToStructure(pnt, [GetType]()), QDBIStruct)
					Marshal.FreeHGlobal(pnt)

					Return entry


				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try

			End Function

			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try

					' A Nothing input yields as many spaces as the marshalled size of sQDBIInt.
					Dim len As Integer = Marshal.SizeOf(ECOMRC.D_ECOM_SUP_XREF.sQDBIInt)
					If byteArray Is Nothing Then
						Return New String(Space(1), len)
					End If
					Dim ret As String = ""
					For Each b As Byte In byteArray
						ret += Chr(b).ToString()
					Next
					Return ret
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function StringToByteArray(ByVal str As String) As Byte()

				Try
					Return New UnicodeEncoding().GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>ECOMRC and structure>" + "D_ECOM_SUP_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
		End Structure

	End Structure

	Partial Public Structure D_ECOM_USER_XREF
		Implements IMasterfileRetriever

		''' <summary>
		''' Tag and ExtraData stay Nothing when the structure is default-initialized; only the
		''' String constructor creates them.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean
		Public EcuxId As String
		Public EcuxId2 As String
		Public EcuxUser As String
		Public EcuxUserName As String
		Public EcuxAcctName As String
		Public EcuxOverrideDi As String
		Public EcuxOverrideYr As String
		Public EcuxUserActiveFlag As String
		Public EcuxCreatePoFlag As String
		Public EcuxPostFlag As String
		Public EcuxFlag6Rfu As String
		Public EcuxFlag7Rfu As String
		Public EcuxFlag8Rfu As String
		Public EcuxFlag9Rfu As String
		Public EcuxFlag10Rfu As String
		Public EcuxDiNo As String
		Public EcuxYrNo As String
		Public EcuxRfu As String
		Public EcuxAuditId As String
		''' <summary>
		''' Unlike the character record fields, the audit date and time are held here as Date and
		''' Integer.
		''' </summary>
		Public EcuxAuditDate As Date
		Public EcuxAuditTime As Integer

		''' <summary>
		''' GetSize passes these shared instances to Marshal.SizeOf, which measures only their
		''' type's marshalled layout, so their contents play no part in the result.
		''' </summary>
		Private Shared sHPInt As New HPStruct
		Private Shared sQDBIInt As New QDBIStruct

		''' <summary>
		''' The argument is ignored; a parameter is needed because a VB structure cannot declare a
		''' parameterless constructor, and this one exists to create Tag and ExtraData.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
		End Sub

		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			' The format string is upper-cased and trimmed before comparing, so " qdbi " selects
			' the QDBI layout; any other value, including an empty string or Nothing (which VB's =
			' treats as empty), falls to the HP layout.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					Return Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeQDBI.  Class>ECOMRC and structure>" + "D_ECOM_USER_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>ECOMRC and structure>" + "D_ECOM_USER_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			Else
				Try
					' This else branch is the default for every non-QDBI format; its error message
					' labels it MPE.
					Return Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>ECOMRC and structure>" + "D_ECOM_USER_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>ECOMRC and structure>" + "D_ECOM_USER_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End If
		End Function

	End Structure

#End Region

End Class
