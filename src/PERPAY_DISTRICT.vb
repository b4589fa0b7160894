#Region "Option Settings"

Option Strict On
Option Explicit On

#End Region

#Region "Imports Statements"

Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

#End Region

#Region "Namespace"

#End Region

Partial Public Class PERPAY

#Region "Classes/Structures/Enums"

	Partial Public Structure DISTRICT
		Implements IMasterfileRetriever

#Region "Private Structures"

		''' <summary>
		''' HP Internal Class, less Header Structure
		''' </summary>
		''' <remarks>This is a slightly awkward structure, in order to 1)
		''' Serialize the structure, 2) Omit the Database header, as we use
		''' CDBSTR variable sized header handling to process the DataBase
		''' header.  As a consequence, in AsString() we cannot call ToString()
		''' to set the Header; and in FromString we do not set the Header.</remarks>
		Partial Private Structure HPStruct
			''' <summary>
			''' Return the bytes of this managed business object as a string.  
			''' 
			''' The point of this is to facilitate execution of addrec8() using
			''' DB_Structures like ADR which refer to more than one database
			''' struct collectively.</summary>
			''' <returns>Returns the bytes of this managed business object as 
			''' a string.
			''' </returns>
			''' <remarks>The default FieldNames() don't include trailing
			''' blanks in the string returned from ToString(), so the size
			''' of ToString() &lt; sizeof bytes in structure.
			''' </remarks>
			Friend Function AsString(
									 ) As String

				' Dimensions
				Dim iStructLength As Integer

#Region "Process"

				' Marshal.SizeOf(Me) is the unmanaged width of the struct, not its managed
				' size, so the byte array and the HGlobal block are both exactly one record
				' wide.
				Try

					' Get the length of the struct
					iStructLength = Marshal.SizeOf(Me)

					' Create the byte array
					Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

					' Allocate a GlobalHTnterop
					Dim ptr As IntPtr = Marshal.AllocHGlobal(iStructLength)

					' Copy the struct into the IntPtr
					Try
						Marshal.StructureToPtr(Me, ptr, True)

						' Copy the Data into the byteArray
						Marshal.Copy(ptr, byteArray, 0, iStructLength)

						' Free the GlobalHTnterop Allocation
					Finally
						Marshal.FreeHGlobal(ptr)
					End Try

					' Return the byteArray as a byte stream
					Return ByteArrayToString(byteArray)

				Catch ex As Exception

					' The error is shown to the user first and then raised again below with
					' the same text.
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>DISTRICT.  message>" _
							 & ex.Message.ToString & "<stacktrace>" _
							 & ex.StackTrace.ToString)

					' The original exception travels only as text in the message, not as
					' InnerException, so callers that catch by type see an
					' ApplicationException.
					Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>DISTRICT.  message>" _
																				& ex.Message.ToString & "<stacktrace>" _
																				& ex.StackTrace.ToString)

				End Try

#End Region

			End Function

			''' <summary>
			''' Called from Public FromString() to populate this instance's structure
			''' from the data byte stream.
			''' </summary>
			''' <param name="str">A byte stream</param>
			''' <returns>Returns a managed business object from the bytes obtained 
			''' from a database.</returns>
			''' <remarks>
			''' Make sure we can read null string from FromString.</remarks>
			Friend Function FromString(
									   ByVal str As String
									  ) As HPStruct

#Region "Process"

				' StringToHGlobalAnsi writes one byte per character plus a terminator, and
				' PtrToStructure reads exactly Marshal.SizeOf(Me) bytes from that block, so
				' a shorter str is first padded with spaces to a full record of characters.
				Try

					' Dimensions
					Dim iStructLength As Integer

					' Get the length of the struct
					iStructLength = Marshal.SizeOf(Me)

					' Allocate a GlobalHTnterop
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructLength)))

					' Move the unmanaged memory over to the managed struct
					Dim tempStruct As Object = Marshal.PtrToStructure(ptr, Me.GetType())

					' Cast the new structure to the current instance
					Dim retVal As HPStruct = If(tempStruct Is Nothing, New HPStruct, DirectCast(tempStruct, HPStruct))

					' Free the GlobalHTnterop Allocation
					Marshal.FreeHGlobal(ptr)

					' Return the Data that's been passed in to this method
					' str.
					Return retVal

				Catch ex As Exception

					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>DISTRICT.  message>" _
										& ex.Message.ToString & "<stacktrace>" _
									& ex.StackTrace.ToString)

					Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>DISTRICT.  message>" _
																					& ex.Message.ToString & "<stacktrace>" _
																				& ex.StackTrace.ToString)

				End Try

#End Region

			End Function

			''' <summary>
			''' Returns the Bytes of a byteArray as a String
			''' </summary>
			''' <param name="byteArray">The byte array used to create the string</param>
			''' <returns>A string that was created from the bytes in the 
			''' byte array.</returns>
			Private Shared Function ByteArrayToString(
													  ByVal byteArray() As Byte
													 ) As String

#Region "Process"

				' The width comes from the shared sHPInt instance rather than from byteArray,
				' because that is the only size available when byteArray is Nothing.
				Try

					' Dimensions
					Dim iStructLength As Integer = Marshal.SizeOf(sHPInt)

					' A Nothing array yields a full-width record of blanks rather than an
					' empty string, so callers always get a fixed-width result.
					If byteArray Is Nothing Then
						Return New String(CChar(Space(1)), iStructLength)
					End If

					' Create a StringBuilder
					Dim retVal As New System.Text.StringBuilder

					' Build the byteArray
					For Each b As Byte In byteArray
						' Chr turns each byte into exactly one character, so the string length
						' equals the byte count and every field keeps its offset; bytes below
						' 128 map to the same ASCII character.
						retVal.Append(Chr(b))
					Next

					' Return the string
					Return retVal.ToString

				Catch ex As Exception

					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>DISTRICT.  message>" _
																										&
																										ex.Message.ToString &
																										"<stacktrace>" &
																										ex.StackTrace.ToString)

					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>DISTRICT.  message>" _
																														& ex.Message.ToString & "<stacktrace>" _
																												 & ex.StackTrace.ToString)

				End Try

#End Region

			End Function

			''' <summary>
			''' Returns the String as a byteArray
			''' </summary>
			''' <param name="str">The string</param>
			''' <returns>the string expressed as bytes.</returns>
			Private Shared Function StringToByteArray(
													  ByVal str As String
													 ) As Byte()

#Region "Process"

				Try

					' UnicodeEncoding is UTF-16 little-endian with two bytes per character, so
					' a 204-character record becomes 408 bytes, unlike the one byte per
					' character that ByteArrayToString reads.
					With New System.Text.UnicodeEncoding
						' GetBytes throws on a Nothing str; the catch below reports it and
						' raises it again.
						Return .GetBytes(str)
					End With

				Catch ex As Exception

					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>DISTRICT.  message>" _
																											 &
																											 ex.Message.ToString &
																											 "<stacktrace>" &
																											 ex.StackTrace.ToString)

					Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>DISTRICT.  message>" _
																																& ex.Message.ToString & "<stacktrace>" _
																														 & ex.StackTrace.ToString)

				End Try

#End Region

			End Function

#End Region

		End Structure

#Region "Database Direct Structures"

		''' <summary>
		''' QDBI Structure
		''' </summary>
		<StructLayout(LayoutKind.Sequential)> Private Structure QDBIStruct
			''' <summary>
			''' Sequential layout with the default Ansi character set marshals each Char as one
			''' byte, so these widths make a 204-byte record with no padding:
			''' 3+30+30+30+18+2+10+8+14+7+14+1+1+5+5+1+1+8+8+8. Field order is byte order, so
			''' moving or resizing a field shifts every field after it.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend No() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Addr1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Addr2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend City() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend State() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Zip() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SuiId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend FicaId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend WorkCompRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend SitId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StrsOption() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PersOption() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend StrsPercent() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend PersPercent() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FicaOption() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

#Region "Methods"

			''' <summary>
			''' Return the bytes of this managed business object as a string.  
			''' 
			''' The point of this is to facilitate execution of addrec8() using
			''' DB_Structures like ADR which refer to more than one database
			''' struct collectively.</summary>
			''' <returns>Returns the bytes of this managed business object as 
			''' a string.
			''' </returns>
			''' <remarks>The default FieldNames() don't include trailing
			''' blanks in the string returned from ToString(), so the size
			''' of ToString() &lt; sizeof bytes in structure.
			''' </remarks>
			Friend Function AsString(
									 ) As String

				' Dimensions
				Dim iStructLength As Integer

#Region "Process"

				' For this structure the result is always 204 characters, one for each
				' marshalled byte.
				Try

					' Get the length of the struct
					iStructLength = Marshal.SizeOf(Me)

					' Create the byte array
					Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

					' Allocate a GlobalHTnterop
					Dim ptr As IntPtr = Marshal.AllocHGlobal(iStructLength)

					' Copy the struct into the IntPtr
					Try
						Marshal.StructureToPtr(Me, ptr, True)

						' Copy the Data into the byteArray
						Marshal.Copy(ptr, byteArray, 0, iStructLength)

						' Free the GlobalHTnterop Allocation
					Finally
						Marshal.FreeHGlobal(ptr)
					End Try

					' Return the byteArray as a byte stream
					Return ByteArrayToString(byteArray)

				Catch ex As Exception

					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>DISTRICT.  message>" _
										& ex.Message.ToString & "<stacktrace>" _
									& ex.StackTrace.ToString)

					Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>DISTRICT.  message>" _
																				& ex.Message.ToString & "<stacktrace>" _
																				& ex.StackTrace.ToString)

				End Try

#End Region

			End Function

			''' <summary>
			''' Called from Public FromString() to populate this instance's structure
			''' from the data byte stream.
			''' </summary>
			''' <param name="str">A byte stream</param>
			''' <returns>Returns a managed business object from the bytes obtained 
			''' from a database.</returns>
			Friend Function FromString(
																	   ByVal str As String
																	  ) As QDBIStruct

#Region "Process"

				' A Nothing str gives IntPtr.Zero, PtrToStructure then returns Nothing, and a
				' default QDBIStruct comes back instead of an error. FreeHGlobal on
				' IntPtr.Zero does nothing.
				Try

					' Dimensions
					Dim iStructLength As Integer

					' Get the length of the struct
					iStructLength = Marshal.SizeOf(Me)

					' Allocate a GlobalHTnterop
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructLength)))

					' Move the unmanaged memory over to the managed struct
					Dim tempStruct As Object = Marshal.PtrToStructure(ptr, Me.GetType())

					' Cast the new structure to the current instance
					Dim retVal As QDBIStruct = If(tempStruct Is Nothing, New QDBIStruct, DirectCast(tempStruct, QDBIStruct))

					' Free the GlobalHTnterop Allocation
					Marshal.FreeHGlobal(ptr)

					' Return the Data that's been passed in to this method
					' str.
					Return retVal

				Catch ex As Exception

					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>DISTRICT.  message>" _
													 & ex.Message.ToString & "<stacktrace>" _
															 & ex.StackTrace.ToString)

					Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>DISTRICT.  message>" _
																														  & ex.Message.ToString & "<stacktrace>" _
																											   & ex.StackTrace.ToString)

				End Try

#End Region

			End Function

			''' <summary>
			''' Returns the Bytes of a byteArray as a String
			''' </summary>
			''' <param name="byteArray">The byte array used to create the string</param>
			''' <returns>A string that was created from the bytes in the 
			''' byte array.</returns>
			Private Shared Function ByteArrayToString(
													  ByVal byteArray() As Byte
													 ) As String

#Region "Process"

				' sQDBIInt is used here only for its size, so a Nothing array returns 204
				' spaces.
				Try

					' Dimensions
					Dim iStructLength As Integer = Marshal.SizeOf(sQDBIInt)

					If byteArray Is Nothing Then
						Return New String(CChar(Space(1)), iStructLength)
					End If

					' Create a StringBuilder
					Dim retVal As New System.Text.StringBuilder

					' Build the byteArray
					For Each b As Byte In byteArray
						retVal.Append(Chr(b))
					Next

					' Return the string
					Return retVal.ToString

				Catch ex As Exception

					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>DISTRICT.  message>" _
																										&
																										ex.Message.ToString &
																										"<stacktrace>" &
																										ex.StackTrace.ToString)

					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>DISTRICT.  message>" _
																														 &
																														 ex.Message.ToString &
																														 "<stacktrace>" &
																												  ex.StackTrace.ToString)

				End Try

#End Region

			End Function

			''' <summary>
			''' Returns the String as a byteArray
			''' </summary>
			''' <param name="str">The string</param>
			''' <returns>The string as bytes</returns>
			Private Shared Function StringToByteArray(
													  ByVal str As String
													 ) As Byte()

#Region "Process"

				Try

					With New System.Text.UnicodeEncoding
						Return .GetBytes(str)
					End With

				Catch ex As Exception

					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>DISTRICT.  message>" _
																											 &
																											 ex.Message.ToString &
																											 "<stacktrace>" &
																											 ex.StackTrace.ToString)

					Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>DISTRICT.  message>" _
																																 & ex.Message.ToString & "<stacktrace>" _
																														  & ex.StackTrace.ToString)

				End Try

#End Region

			End Function

#End Region

		End Structure

#End Region

#Region "Properties"


#End Region

	End Structure

#End Region

End Class

#Region "OnSubClassDefinitions"


#End Region

#Region "closing statements"
#End Region
