' Fixed-width text records of application master data are turned into D_APPLICATION values by
' laying the text over one of two sequential structures whose char-array fields take one byte per
' character, then decoding each field. The public FromString picks the layout from a format name
' and calls that nested structure's FromString to overlay the padded text. It then passes each
' char array through the imported HP or COMP decoders into the typed fields of a fresh
' D_APPLICATION. The nested structures also convert the other way with AsString, marshalling their
' fields into unmanaged memory and reading the bytes back as characters. StringToObject and
' ObjectToString expose the conversions through IMasterfileRetriever. D_CTL_OPTION holds plain
' fields only and has no conversion code of its own.
Option Strict Off
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class SYSCTL

	''' <summary>
	''' This is a database interface class that talks to D_APPLICATION.DB
	''' It handles all the details.
	''' </summary>
	Partial Public Structure D_APPLICATION
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		'  D_APPLICATION.KEY.AppId
		'  D_APPLICATION.AuditId
		'  D_APPLICATION.AuditDate
		'  D_APPLICATION.AuditTime
		'  D_APPLICATION.DESC
		'  D_APPLICATION.ABBR
		'  D_APPLICATION.MISCFLAGS(20)
		'    D_APPLICATION.BOUNDA
		'      D_APPLICATION.BOUNDA.BOUNDA(1)
		Private Structure HPStruct
			'        D_APPLICATION.BOUNDA.HP.APPID
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Friend AppId() As Char
			'        D_APPLICATION.BOUNDA.HP.AUDITID
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
			'        D_APPLICATION.BOUNDA.HP.AUDITDATE
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
			'        D_APPLICATION.BOUNDA.HP.AUDITTIME
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
			'        D_APPLICATION.BOUNDA.HP.DESC
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc() As Char
			'        D_APPLICATION.BOUNDA.HP.ABBR
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Abbr() As Char
			'        D_APPLICATION.BOUNDA.HP.MISCFLAGS(20)
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(1)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_1() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(2)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_2() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(3)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_3() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(4)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_4() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(5)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_5() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(6)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_6() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(7)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_7() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(8)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_8() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(9)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_9() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(10)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_10() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(11)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_11() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(12)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_12() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(13)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_13() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(14)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_14() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(15)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_15() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(16)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_16() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(17)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_17() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(18)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_18() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(19)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_19() As Char
			'          D_APPLICATION.BOUNDA.HP.MISCFLAGS(20)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_20() As Char
			''' <summary>
			''' Builds the record text by marshalling this value into unmanaged memory and reading
			''' the bytes back, so the result has exactly SizeOf(Me) characters at fixed offsets:
			''' AppId 0-15, AuditId 16-19, AuditDate 20-23, AuditTime 24-27, Desc 28-87, Abbr 88-95
			''' and the twenty flags 96-115.
			''' </summary>
			Friend Function AsString() As String
				Try

					' SizeOf works from the type and its MarshalAs sizes, not from the managed
					' arrays, so the buffer length depends only on the SizeConst values and not on
					' what the fields currently hold.
					Dim lSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					' a permanent buffer could be used to store the data in an instance member instead
					' of re-allocating for every call.  It's a fine point, however.
					Dim ptrBuffer As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lSize)

					' The inner Finally frees the unmanaged buffer whether StructureToPtr or Copy
					' succeeds or throws, and it does so before the outer Catch reports anything.
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrBuffer, True)
						System.Runtime.InteropServices.Marshal.Copy(ptrBuffer, byteArray, 0, lSize)
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuffer)
					End Try
					' Chr turns each byte into one character, so a 116-byte buffer gives a
					' 116-character string, and bytes above 127 map through the current ANSI code
					' page.
					Return ByteArrayToString(byteArray)
				Catch e As System.Exception
					' The message box appears before the exception is raised, and the new
					' ApplicationException carries only the text and stack trace of the original,
					' not the original exception itself.
					MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' A str shorter than SizeOf(Me), which is 116 for this layout, is first padded with
			''' spaces to that length. PtrToStructure reads that many bytes from the start of the
			''' converted buffer, so any extra characters are ignored.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					' Me supplies only the size and the type here, so none of its current field
					' values reach the returned structure.
					Dim lSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' in the hope that this speeds things up some, use Ansi as the translation type here
					Dim pStructure As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lSize)))
					' PtrToStructure returns Object, and Option Strict Off lets it be assigned to
					' HPStruct without a cast. For example, padding "ABC" gives AppId as "ABC"
					' followed by 13 spaces, and every later field comes back as spaces.
					Dim S As HPStruct = System.Runtime.InteropServices.Marshal.PtrToStructure(pStructure, Me.GetType())
					' The buffer is freed only after PtrToStructure has copied its bytes into new
					' managed arrays, so the returned structure does not refer to the freed
					' memory.
					System.Runtime.InteropServices.Marshal.FreeHGlobal(pStructure)
					Return S
				Catch e As System.Exception
					MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					' The size of the stored sHPInt is used only to build the blank result for a
					' Nothing input. When an array is supplied, its own length sets the length of
					' the string.
					Dim iLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then
						' Option Strict Off lets the one-space string from Space(1) convert to a
						' Char, so the result is iLen spaces, which is 116 for this layout.
						' AsString always passes an allocated array, so it never reaches this
						' branch.
						Return New String(Space(1), iLen)
					Else
						Dim x As New System.Text.StringBuilder
						For Each b As Byte In byteArray
							x.Append(Chr(b))
						Next
						Return x.ToString()
					End If
				Catch e As System.Exception
					MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' UnicodeEncoding writes UTF-16 little-endian at two bytes per character, so "AB"
			''' becomes 4 bytes. That is twice the one-byte-per-character width of the marshalled
			''' layout. A Nothing argument makes GetBytes throw, and the error is reported and
			''' rethrown below.
			''' </summary>
			Shared Private Function StringToByteArray(ByVal str As String) As Byte()
				Try
					' Unicode may be best for performance(?)  UTF8 is probably better for file output and such.
					Dim U As New System.Text.UnicodeEncoding
					Return U.GetBytes(str)
				Catch e As System.Exception
					MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
		End Structure
		'      D_APPLICATION.QDBI
		'        D_APPLICATION.QDBI.BOUNDQ
		'          D_APPLICATION.QDBI.BOUNDQ.QDBI(1)
		Private Structure QDBIStruct
			'            D_APPLICATION.QDBI.QDBI.APPID
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Friend AppId() As Char
			'            D_APPLICATION.QDBI.QDBI.AUDITID
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
			'            D_APPLICATION.QDBI.QDBI.AUDITDATE
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
			'            D_APPLICATION.QDBI.QDBI.AUDITTIME
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
			'            D_APPLICATION.QDBI.QDBI.DESC
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc() As Char
			'            D_APPLICATION.QDBI.QDBI.ABBR
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Abbr() As Char
			'            D_APPLICATION.QDBI.QDBI.MISCFLAGS(20)
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(1)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_1() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(2)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_2() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(3)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_3() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(4)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_4() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(5)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_5() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(6)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_6() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(7)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_7() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(8)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_8() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(9)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_9() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(10)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_10() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(11)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_11() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(12)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_12() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(13)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_13() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(14)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_14() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(15)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_15() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(16)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_16() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(17)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_17() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(18)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_18() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(19)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_19() As Char
			'              D_APPLICATION.QDBI.QDBI.MISCFLAGS(20)
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_20() As Char
			''' <summary>
			''' These are the same marshal-and-read-back steps as the other layout, but the wider
			''' audit fields shift the offsets: AppId 0-15, AuditId 16-23, AuditDate 24-31,
			''' AuditTime 32-39, Desc 40-99, Abbr 100-107 and flags 108-127.
			''' </summary>
			Friend Function AsString() As String
				Try

					Dim lSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					' a permanent buffer could be used to store the data in an instance member instead
					' of re-allocating for every call.  It's a fine point, however.
					Dim ptrBuffer As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lSize)

					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrBuffer, True)
						System.Runtime.InteropServices.Marshal.Copy(ptrBuffer, byteArray, 0, lSize)
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuffer)
					End Try
					Return ByteArrayToString(byteArray)
				Catch e As System.Exception
					MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' The input is padded to 128 characters, so a 116-character record gets 12 trailing
			''' spaces and is then read with these wider offsets. The text is not checked against
			''' either layout.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim lSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' in the hope that this speeds things up some, use Ansi as the translation type here
					Dim pStructure As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lSize)))
					' The Object result is assigned without a cast under Option Strict Off. A null
					' str reaches StringToHGlobalAnsi unpadded instead of being replaced with
					' spaces.
					Dim S As QDBIStruct = System.Runtime.InteropServices.Marshal.PtrToStructure(pStructure, Me.GetType())
					System.Runtime.InteropServices.Marshal.FreeHGlobal(pStructure)
					Return S
				Catch e As System.Exception
					MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					' iLen comes from sQDBIInt, so a Nothing array here yields 128 spaces instead
					' of 116.
					Dim iLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
					If byteArray Is Nothing Then
						Return New String(Space(1), iLen)
					Else
						Dim x As New System.Text.StringBuilder
						For Each b As Byte In byteArray
							x.Append(Chr(b))
						Next
						Return x.ToString()
					End If
				Catch e As System.Exception
					MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' This uses the same UTF-16 encoding as the other layout's helper, so its output is
			''' two bytes per character and not the 128-byte record width.
			''' </summary>
			Shared Private Function StringToByteArray(ByVal str As String) As Byte()
				Try
					' Unicode may be best for performance(?)  UTF8 is probably better for file output and such.
					Dim U As New System.Text.UnicodeEncoding
					Return U.GetBytes(str)
				Catch e As System.Exception
					MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
		End Structure
		''' <summary>
		''' Convert a string, HP or other depending on the DataFormatString, to a structure.  Public way.
		'''  Meaning:  download to a structure from a file.
		''' </summary>
		''' <param name="str">The string to be converted into a structure.</param>
		''' <param name="DataFormatString">"HP" = Hewlett-Packard, "Windows" = Windows/Unix/AIX, "TELTANOR" = TELTANORAppLib.  Default to "TELTANOR".</param>
		''' <returns>The structure, which must be cast to the proper structure on the receiving end.</returns>
		''' <remarks>str.Length may not always be the same as sHPInt.AsString.Length.</remarks>
		Public Function FromString(ByVal str As System.String, ByVal DataFormatString As String) As D_APPLICATION
			Try
				' The result is built in a new value t, so the record fields of Me are not changed
				' by the parse.
				Dim t As New D_APPLICATION(Nothing)
				Dim DataFormatStringLocal As String
				' Trimming and upper-casing first means " qdbi " and "Qdbi" choose the same branch
				' as "QDBI".
				DataFormatStringLocal = Trim(UCase(DataFormatString))
				Select Case DataFormatStringLocal
					Case "QDBI"
						' Only "QDBI", after trimming and upper-casing, selects the 128-character
						' layout. Every other value, including "HP", "Windows" and "TELTANOR" from
						' the doc comment, falls to the 116-character layout below.
						sQDBIInt = sQDBIInt.FromString(str)
						' By this point the parsed record sits in sQDBIInt, where it stays after
						' the call. New String turns each char array into a string of its
						' SizeConst length before decoding, for example 16 characters for AppId.
						t.AppId = HPStrToVBStr(New String(sQDBIInt.AppId))
						t.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
						' In this layout the 8-character audit date and time are decoded with the
						' HPUnsignedNum helpers, not the COMP helpers used in the other branch.
						t.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
						t.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
						t.Desc = HPStrToVBStr(New String(sQDBIInt.Desc))
						t.Abbr = HPStrToVBStr(New String(sQDBIInt.Abbr))
						' Flag n of the record lands at zero-based index n-1. MiscFlags20_1 at
						' offset 108 becomes MiscFlags20(0), and MiscFlags20_20 at offset 127
						' becomes MiscFlags20(19).
						t.MiscFlags20(0) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_1))
						t.MiscFlags20(1) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_2))
						t.MiscFlags20(2) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_3))
						t.MiscFlags20(3) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_4))
						t.MiscFlags20(4) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_5))
						t.MiscFlags20(5) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_6))
						t.MiscFlags20(6) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_7))
						t.MiscFlags20(7) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_8))
						t.MiscFlags20(8) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_9))
						t.MiscFlags20(9) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_10))
						t.MiscFlags20(10) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_11))
						t.MiscFlags20(11) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_12))
						t.MiscFlags20(12) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_13))
						t.MiscFlags20(13) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_14))
						t.MiscFlags20(14) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_15))
						t.MiscFlags20(15) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_16))
						t.MiscFlags20(16) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_17))
						t.MiscFlags20(17) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_18))
						t.MiscFlags20(18) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_19))
						t.MiscFlags20(19) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_20))
					' Any other format name, including an empty one, is read with the
					' 116-character layout.
					Case Else
						' sHPInt is overwritten by this parse and keeps the last record read
						' through this branch.
						sHPInt = sHPInt.FromString(str)
						t.AppId = HPStrToVBStr(New String(sHPInt.AppId))
						t.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
						' Here the 4-character audit date and time go through the COMP decoders,
						' so the two layouts differ in both field width and decoding for these two
						' values.
						t.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
						t.AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)
						t.Desc = HPStrToVBStr(New String(sHPInt.Desc))
						t.Abbr = HPStrToVBStr(New String(sHPInt.Abbr))
						' The flags map as in the QDBI branch but start at offset 96.
						' MiscFlags20_1 becomes MiscFlags20(0), and MiscFlags20_20 at offset 115
						' becomes MiscFlags20(19).
						t.MiscFlags20(0) = HPStrToVBStr(New String(sHPInt.MiscFlags20_1))
						t.MiscFlags20(1) = HPStrToVBStr(New String(sHPInt.MiscFlags20_2))
						t.MiscFlags20(2) = HPStrToVBStr(New String(sHPInt.MiscFlags20_3))
						t.MiscFlags20(3) = HPStrToVBStr(New String(sHPInt.MiscFlags20_4))
						t.MiscFlags20(4) = HPStrToVBStr(New String(sHPInt.MiscFlags20_5))
						t.MiscFlags20(5) = HPStrToVBStr(New String(sHPInt.MiscFlags20_6))
						t.MiscFlags20(6) = HPStrToVBStr(New String(sHPInt.MiscFlags20_7))
						t.MiscFlags20(7) = HPStrToVBStr(New String(sHPInt.MiscFlags20_8))
						t.MiscFlags20(8) = HPStrToVBStr(New String(sHPInt.MiscFlags20_9))
						t.MiscFlags20(9) = HPStrToVBStr(New String(sHPInt.MiscFlags20_10))
						t.MiscFlags20(10) = HPStrToVBStr(New String(sHPInt.MiscFlags20_11))
						t.MiscFlags20(11) = HPStrToVBStr(New String(sHPInt.MiscFlags20_12))
						t.MiscFlags20(12) = HPStrToVBStr(New String(sHPInt.MiscFlags20_13))
						t.MiscFlags20(13) = HPStrToVBStr(New String(sHPInt.MiscFlags20_14))
						t.MiscFlags20(14) = HPStrToVBStr(New String(sHPInt.MiscFlags20_15))
						t.MiscFlags20(15) = HPStrToVBStr(New String(sHPInt.MiscFlags20_16))
						t.MiscFlags20(16) = HPStrToVBStr(New String(sHPInt.MiscFlags20_17))
						t.MiscFlags20(17) = HPStrToVBStr(New String(sHPInt.MiscFlags20_18))
						t.MiscFlags20(18) = HPStrToVBStr(New String(sHPInt.MiscFlags20_19))
						t.MiscFlags20(19) = HPStrToVBStr(New String(sHPInt.MiscFlags20_20))
				End Select
				' t is a structure, so the caller receives its own copy of it.
				Return t
			Catch e As System.Exception
				' A failure inside a nested FromString has already shown one message box and been
				' wrapped once. Here a second box appears, and the final message nests the text of
				' the first.
				MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				Throw New System.ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' Returns object as a string formatted according to DataFormatString.
		''' </summary>
		''' <param name="obj">The object to convert.</param>
		''' <param name="DataFormatString">"HP" = Hewlett-Packard, "Windows" = Windows/Unix/AIX, "TELTANOR" = TELTANORAppLib.  Default to "TELTANOR".</param>
		''' <returns>The converted object.</returns>
		Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
			' obj is not read, so the text always comes from this instance through the AsString
			' overload that takes the format name.
			Return Me.AsString(DataFormatString)
		End Function

		''' <summary>
		''' Convert a string, windows or other depending on the DataFormatString, to an object.  Public access.
		'''  Meaning:  download to a structure from a file.
		''' </summary>
		''' <param name="str">The string to be converted into a structure.</param>
		''' <param name="DataFormatString">"HP" = Hewlett-Packard, "Windows" = Windows/Unix/AIX, "TELTANOR" = TELTANORAppLib.  Default to "TELTANOR".</param>
		''' <returns>The object, addressable against D_APPLICATION or IMasterfileRetriever</returns>
		''' <remarks>str.Length may not always be the same as sHPInt.AsString.Length.</remarks>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
			' The D_APPLICATION built by FromString is boxed into the interface and returned. This
			' instance's own record fields are not set from str.
			Return Me.FromString(str, DataFormatString)
		End Function

	End Structure


	''' <summary>
	''' This is a database interface class that talks to CTL_OPTION.DB
	''' It handles all the details.
	''' </summary>
	Partial Public Structure D_CTL_OPTION
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		'  CTL_OPTION.DB
		Public Tag As Object
		''' <summary>
		''' This is a reference field in a structure, so every copy of a D_CTL_OPTION shares the
		''' same dictionary. It stays Nothing until something assigns it.
		''' </summary>
		Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object) 'should only be set when needed

		''' <summary>
		''' IsDirty defaults to False, and nothing in this structure sets or reads it.
		''' </summary>
		Public IsDirty As Boolean
		Public UserUser As String
		Public UserAcct As String
		Public Filler1 As String
		Public CtloptId As String
		Public UcUserUser As String
		Public UcUserAcct As String
		Public Filler2 As String
		Public UcCtloptId As String
		Public AuditId As String
		Public AuditDate As Date
		Public AuditTime As Int32
		''' <summary>
		''' In a default instance this array is Nothing. Like Tag and ExtraData it is a reference,
		''' so copies of the structure share one array, and a flag written through one copy shows in
		''' the others.
		''' </summary>
		<ArraySize(19)> Public MiscFlags20() As String
		Public CtlParms As String
		Public CtlParmsRfu As String
		''' <summary>
		''' SeqNo is an Int32 value field, so it is copied along with the structure and defaults to
		''' 0.
		''' </summary>
		Public SeqNo As Int32
	End Structure
End Class
