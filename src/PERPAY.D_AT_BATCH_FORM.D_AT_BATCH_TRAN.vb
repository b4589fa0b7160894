Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Imports TELTANOR.Utilities
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

	Partial Public Structure D_AT_BATCH_FORM
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' Sequential Ansi layout marshals each Char array as one byte per character, so the record
		''' is the sum of the SizeConst values: 3+9+4+4+4+6+4+2+8+8+8 = 60 bytes. Field order is
		''' column order, so reordering or resizing a field shifts every later column.
		''' </summary>
		<StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> _
		Private Structure QDBIStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend AtfDiSsn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend AtfSsn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AtfRefYear() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AtfNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AtfSite() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend AtfFormNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AtfFormSeqNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AtfPppSeqNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AtfAuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AtfAuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AtfAuditTime() As Char
			''' <summary>
			''' Returns the marshaled record as a string with one character per byte, so its length
			''' equals the record width.
			''' </summary>
			Friend Function AsString() As String
				'========================================================================
				'- Declaration
				Try
					'- Calculate the size of this structure
					Dim lngStructSize As Integer = Marshal.SizeOf(Me)
					' The buffer is sized from the marshaled width, not the managed size, because
					' the fixed-width byte image is what gets copied out.
					Dim bytDataArray(Marshal.SizeOf(Me) - 1) As Byte
					Dim memIntPtr0 As IntPtr = Marshal.AllocHGlobal(lngStructSize)
					Try
						Marshal.StructureToPtr(Me, memIntPtr0, True)
						Marshal.Copy(memIntPtr0, bytDataArray, 0, lngStructSize)
					Finally
						Marshal.FreeHGlobal(memIntPtr0)
					End Try
					' Each byte becomes one character, so a 60-byte record yields a 60-character
					' string.
					AsString = ByteArrayToString(bytDataArray)
				Catch e As Exception
					' The dialog appears before the rethrow and blocks until dismissed. The new
					' exception carries the original message and stack trace only as text.
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
				End Try
			End Function
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					'- Calculate the size of this structure
					Dim lngStructSize As Integer = Marshal.SizeOf(Me)

					' StringToHGlobalAnsi writes the string as ANSI bytes plus a terminating null.
					' PtrToStructure then reads the full record width from that block, so a
					' shorter string is first padded with spaces to that many characters.
					Dim InMemIntPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lngStructSize)))
					Dim obj As Object = Marshal.PtrToStructure(InMemIntPtr, Me.[GetType]())
					' PtrToStructure returns a boxed copy. A default structure is substituted only
					' if it returns Nothing.
					Dim str1 As QDBIStruct = If(Not obj Is Nothing, CType(obj, QDBIStruct), New QDBIStruct())

					' The block is freed only after PtrToStructure has copied the data into the
					' managed structure.
					Marshal.FreeHGlobal(InMemIntPtr)
					'- Now move from the pointer to the structure
					Return str1
				Catch e As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
				End Try
			End Function
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				'========================================================================
				'- Declaration
				'- PURPOSE: Return the string that represents the Byte array
				'- INPUT:   Byte array
				'- RETURN:  String
				'========================================================================
				Try

					'- Get the size of our data array
					Dim lngStringSize As Integer = Marshal.SizeOf(sQDBIInt)

					' A Nothing array yields a record-width string of spaces, so callers still get
					' a fixed-width value.
					If byteArray Is Nothing Then
						ByteArrayToString = New String(Space(1), lngStringSize)

						Exit Function
					End If

					'- Convert Byte array to String.  Each character is a byte in this case.
					Dim bld As New System.Text.StringBuilder
					Dim indx As Byte
					For Each indx In byteArray
						' Bytes above 127 are mapped through the system ANSI code page by Chr.
						bld.Append(Chr(indx))
					Next
					ByteArrayToString = bld.ToString()

				Catch e As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
				End Try
			End Function
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				'==============================================================================
				'- Declaration
				'- Purpose: Convert String to Byte array
				'- Input:   String
				'- Return:  Byte array    
				'==============================================================================
				Try
					' UnicodeEncoding writes two bytes per character (UTF-16 little-endian), so a
					' 60-character string gives 120 bytes.
					Dim encoding As New System.Text.UnicodeEncoding()

					StringToByteArray = encoding.GetBytes(str)

				Catch e As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
				End Try
			End Function
		End Structure
		Partial Private Structure HPStruct
			''' <summary>
			''' Same conversion as the QDBI form, but the record width read from the string is
			''' HPStruct's marshaled size.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					'- Calculate the size of this structure
					Dim lngStructSize As Integer = Marshal.SizeOf(Me)
					Dim InMemIntPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lngStructSize)))
					Dim obj As Object = Marshal.PtrToStructure(InMemIntPtr, Me.[GetType]())
					Dim str1 As HPStruct = If(Not obj Is Nothing, CType(obj, HPStruct), New HPStruct())
					Marshal.FreeHGlobal(InMemIntPtr)
					'- Now move from the pointer to the structure
					Return str1
				Catch e As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
				End Try
			End Function
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				'========================================================================
				'- Declaration
				'- PURPOSE: Return the string that represents the Byte array
				'- INPUT:   Byte array
				'- RETURN:  String
				'========================================================================
				Try

					'- Get the size of our data array
					Dim lngStringSize As Integer = Marshal.SizeOf(sHPInt)

					If byteArray Is Nothing Then
						ByteArrayToString = New String(Space(1), lngStringSize)

						Exit Function
					End If

					'- Convert Byte array to String.  Each character is a byte in this case.
					Dim bld As New System.Text.StringBuilder
					Dim indx As Byte
					For Each indx In byteArray
						bld.Append(Chr(indx))
					Next
					ByteArrayToString = bld.ToString()

				Catch e As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
				End Try
			End Function
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				'==============================================================================
				'- Declaration
				'- Purpose: Convert String to Byte array
				'- Input:   String
				'- Return:  Byte array    
				'==============================================================================
				Try
					Dim encoding As New System.Text.UnicodeEncoding()

					StringToByteArray = encoding.GetBytes(str)

				Catch e As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
				End Try
			End Function
		End Structure
	End Structure

	Partial Public Structure D_AT_BATCH_TRAN
		Implements TELTANORNetBase.IMasterfileRetriever

#Region "Constructors and class variables"
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' Constructor
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		''' <summary>
		'''  You can add a dummy paramter of any kind to any Structure> 
		''' </summary>
		Public Sub New(ByVal dummy As String)
			'- Do initializations of variables (if necessary, but that will be rare since
			'- we are handing over new instances of D_AT_BATCH_TRAN)
			Tag = New Object()
			ExtraData = New Dictionary(Of String, Object)()
			' ReDim with upper bound 24 gives indices 0 to 24, which is 25 absence entries. The
			' three arrays are parallel and share the same index.
			ReDim DatArNo(24)
			ReDim DatHoursAbsent(24)
			ReDim DatDateAbsent(24)


		End Sub

		''' <summary>
		''' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI width. Any
		''' other value, including Nothing or an empty string, returns the HPStruct width.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

			'- QDBI
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					'- Calculate the size of this structure
					GetSize = Marshal.SizeOf(sQDBIInt)
				Catch e As Exception
					MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
				End Try

				'- MPE or None
			Else
				Try
					'- Calculate the size of this structure
					GetSize = Marshal.SizeOf(sHPInt)
				Catch e As Exception
					MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
					Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
				End Try
			End If

		End Function

#End Region

		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)

		Public IsDirty As Boolean
		Public DatDiSsn As String
		Public DatSsn0 As Integer
		Public DatSsn As Integer
		Public DatDiSsn2 As String
		Public DatSsn02 As Integer
		Public DatSsn2 As Integer
		Public DatRefYear As String
		Public DatNo As String
		Public DatSite As String
		Public DatDiSsn3 As String
		Public DatRefYear3 As String
		Public DatFormNo As Integer
		Public DatFormSeqNo As String
		Public DatPppSeqNo As String
		' TYPE="OCCURS"
		<ArraySize(24)> Public DatArNo() As String
		<ArraySize(24)> Public DatHoursAbsent() As Double
		<ArraySize(24)> Public DatDateAbsent() As DateTime
		Public DatNoAbsence As String
		Public Filler As String
		Public DatPostedDate As DateTime
		Public DatAuditDate As DateTime
		Public DatAuditTime As Integer
		Public DatAuditId As String

		''' <summary>
		''' These shared instances are used only to measure the marshaled widths with
		''' Marshal.SizeOf.
		''' </summary>
		Private Shared sHPInt As HPStruct
		Private Shared sQDBIInt As QDBIStruct

	End Structure

End Class
