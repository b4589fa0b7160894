' Converts a VP_DETAIL record between its field values and a fixed-width text record in one of two
' layouts, QDBI or HP, chosen by a format string. The public AsString encodes each field through
' QSSHPNET helpers into the char arrays of QDBIStruct or HPStruct. That struct's own AsString then
' marshals it to unmanaged memory and reads it back byte by byte as a string. FromString reverses
' the path: the nested FromString marshals the text into the struct, and the public method decodes
' each array into a new VP_DETAIL. Both directions go through the scratch fields sQDBIInt and
' sHPInt, which each call overwrites, and ObjectToString and StringToObject expose the pair
' through IMasterfileRetriever.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS
	
	Partial Structure VP_DETAIL
		Implements IMasterfileRetriever

#Region "String Formatting Functions"
		''' <summary>
		''' HP layout: each field is a fixed-size char array marshalled inline, so field order and
		''' SizeConst values set both the record width and every field's offset. Changing one width
		''' or reordering fields moves every field after it.
		''' </summary>
		Private Structure HPStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend VpdDiGl() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend VpdNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend VpdDiNoRef() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend VpdWrNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend VpdDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
			Friend VpdSsn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
			Friend VpdDesc() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend VpdTransSource() As Char
			''' <summary>
			''' Amount is 8 chars here against 16 in QDBIStruct, and it is filled by VarToCOMP3
			''' rather than the QDBI number formatter.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend VpdAmount() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend VpdAuditDate() As Char
			''' <summary>
			''' AuditId is 4 chars in the HP layout but 8 in the QDBI layout.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend VpdAuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend VpdAuditTime() As Char

			''' <summary>
			''' Copies the struct into an unmanaged block of exactly SizeOf bytes, then copies those
			''' bytes into arr, so the result has one character per record byte.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim arr(Marshal.SizeOf(Me) - 1) As Byte
					Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
					' The Finally frees the block even when StructureToPtr or Copy throws.
					Try
						Marshal.StructureToPtr(Me, ptr, True)
						Marshal.Copy(ptr, arr, 0, size)
					Finally
						Marshal.FreeHGlobal(ptr)
					End Try
					Return ByteArrayToString(arr)
				Catch e As Exception
					' Each catch in this file shows a modal message box, which blocks until
					' dismissed, then throws an ApplicationException whose text carries the
					' original message and stack trace; the original exception is not attached as
					' InnerException.
					MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim ptr As IntPtr
					' The string is converted to ANSI bytes and SizeOf bytes are read from that
					' copy. A shorter str is therefore padded with spaces to a whole record: 99
					' characters for HP, 113 for QDBI.
					ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					' PtrToStructure reads only the first SizeOf bytes of the ANSI copy back into
					' the char arrays, so anything past one whole record in str is ignored.
					Dim tmp As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
					' The returned struct holds managed arrays copied out of the buffer, so the
					' buffer can be freed before returning.
					Marshal.FreeHGlobal(ptr)
					Return tmp
				Catch e As Exception
					MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' Each byte becomes one character through Chr, which maps bytes above 127 by the
			''' system ANSI code page, so the string is as long as the array. A Nothing array gives
			''' a string of spaces as long as the HP record, whichever struct called.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					Dim iSize As Integer = Marshal.SizeOf(sHPInt)
					If (byteArray Is Nothing) Then
						Return New String(CChar(Space(1)), iSize)
					End If
					Dim result As String = ""
					For Each b In byteArray
						result += Chr(b).ToString
					Next b
					Return result
				Catch e As Exception
					MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					' UnicodeEncoding is UTF-16, two bytes per character, unlike the single-byte
					' ANSI path FromString uses; a 99-character string gives 198 bytes here.
					Dim enc As Encoding = New UnicodeEncoding()
					Return enc.GetBytes(str)
				Catch e As Exception
					MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
		End Structure
		Partial Private Structure QDBIStruct
			''' <summary>
			''' QDBI layout: DiGl and DiNoRef widen to 3, Amount to 16 and AuditId to 8, giving the
			''' longer record. AsString and FromString below work as in HPStruct.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
			Friend VpdDiGl() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend VpdNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
			Friend VpdDiNoRef() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend VpdWrNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend VpdDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
			Friend VpdSsn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
			Friend VpdDesc() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend VpdTransSource() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
			Friend VpdAmount() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend VpdAuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend VpdAuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend VpdAuditTime() As Char

			Friend Function AsString() As String
				Try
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
				Catch e As Exception
					MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim ptr As IntPtr
					ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					Dim tmp As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
					Marshal.FreeHGlobal(ptr)
					Return tmp
				Catch e As Exception
					MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
		End Structure

#End Region

#Region "IMasterfileRetriever Interface Functions"

		''' <summary>
		''' The format name is trimmed and upper-cased before comparing, so " qdbi " selects QDBI;
		''' every other value, including an empty string, falls through to the HP layout.
		''' </summary>
		Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
			Dim DataFormatType As String = Trim(UCase(DataFormatString))
			If DataFormatType = "QDBI" Then
				Try
					' A string field that is Nothing is written as spaces of its field width;
					' otherwise it is right-padded with spaces to at least that width. PadRight
					' never shortens, so a longer value reaches the helper at full length.
					With sQDBIInt
						If VpdDiGl Is Nothing Then
							' In QDBI the two code fields go through InflateString with width 3
							' and "0", while FromString reads them back through DeflateString with
							' width 2. They therefore move between a 3-wide record field and a
							' 2-wide value.
							.VpdDiGl = QSSHPNET.InflateString(Space(3), 3, "0", False)
						Else
							.VpdDiGl = QSSHPNET.InflateString(VpdDiGl.PadRight(3), 3, "0", False)
						End If
						If VpdNo Is Nothing Then
							.VpdNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
						Else
							.VpdNo = QSSHPNET.VBStrToHPStr(VpdNo.PadRight(6), 6)
						End If
						If VpdDiNoRef Is Nothing Then
							.VpdDiNoRef = QSSHPNET.InflateString(Space(3), 3, "0", False)
						Else
							.VpdDiNoRef = QSSHPNET.InflateString(VpdDiNoRef.PadRight(3), 3, "0", False)
						End If
						If VpdWrNo Is Nothing Then
							.VpdWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
						Else
							.VpdWrNo = QSSHPNET.VBStrToHPStr(VpdWrNo.PadRight(8), 8)
						End If
						' Date fields get no Nothing check here; VBDateToHPUnsignedNum turns them
						' into the 8-char date field.
						.VpdDate = QSSHPNET.VBDateToHPUnsignedNum(VpdDate)
						If VpdSsn Is Nothing Then
							.VpdSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
						Else
							.VpdSsn = QSSHPNET.VBStrToHPStr(VpdSsn.PadRight(9), 9)
						End If
						If VpdDesc Is Nothing Then
							.VpdDesc = QSSHPNET.VBStrToHPStr(Space(30), 30)
						Else
							.VpdDesc = QSSHPNET.VBStrToHPStr(VpdDesc.PadRight(30), 30)
						End If
						If VpdTransSource Is Nothing Then
							.VpdTransSource = QSSHPNET.VBStrToHPStr(Space(6), 6)
						Else
							.VpdTransSource = QSSHPNET.VBStrToHPStr(VpdTransSource.PadRight(6), 6)
						End If
						' Amount is encoded with 13 and 2, the same pair passed to VarToCOMP3 on
						' the HP side, but into a 16-char field; FromString decodes it with
						' QDBISignedNumToVar and scale 2.
						.VpdAmount = QSSHPNET.VarToQDBISignedNum(VpdAmount, 13, 2)
						.VpdAuditDate = QSSHPNET.VBDateToHPUnsignedNum(VpdAuditDate)
						If VpdAuditId Is Nothing Then
							.VpdAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
						Else
							.VpdAuditId = QSSHPNET.VBStrToHPStr(VpdAuditId.PadRight(8), 8)
						End If
						.VpdAuditTime = QSSHPNET.VarToHPUnsignedNum(VpdAuditTime, 8, 0)
					End With
					' sQDBIInt keeps the encoded values after this returns, until the next
					' AsString or FromString overwrites it.
					Return sQDBIInt.AsString
				Catch e As Exception
					MsgBox("Error in public AsString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			Else
				Try
					' The HP branch writes the code fields as plain 2-wide strings, with no
					' InflateString step.
					With sHPInt
					If VpdDiGl Is Nothing Then
						.VpdDiGl = QSSHPNET.VBStrToHPStr(Space(2), 2)
					Else
						.VpdDiGl = QSSHPNET.VBStrToHPStr(VpdDiGl.PadRight(2), 2)
					End If
					If VpdNo Is Nothing Then
						.VpdNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
					Else
						.VpdNo = QSSHPNET.VBStrToHPStr(VpdNo.PadRight(6), 6)
					End If
					If VpdDiNoRef Is Nothing Then
						.VpdDiNoRef = QSSHPNET.VBStrToHPStr(Space(2), 2)
					Else
						.VpdDiNoRef = QSSHPNET.VBStrToHPStr(VpdDiNoRef.PadRight(2), 2)
					End If
					If VpdWrNo Is Nothing Then
						.VpdWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
					Else
						.VpdWrNo = QSSHPNET.VBStrToHPStr(VpdWrNo.PadRight(8), 8)
					End If
					.VpdDate = QSSHPNET.VBDateToHPUnsignedNum(VpdDate)
					If VpdSsn Is Nothing Then
						.VpdSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
					Else
						.VpdSsn = QSSHPNET.VBStrToHPStr(VpdSsn.PadRight(9), 9)
					End If
					If VpdDesc Is Nothing Then
						.VpdDesc = QSSHPNET.VBStrToHPStr(Space(30), 30)
					Else
						.VpdDesc = QSSHPNET.VBStrToHPStr(VpdDesc.PadRight(30), 30)
					End If
					If VpdTransSource Is Nothing Then
						.VpdTransSource = QSSHPNET.VBStrToHPStr(Space(6), 6)
					Else
						.VpdTransSource = QSSHPNET.VBStrToHPStr(VpdTransSource.PadRight(6), 6)
					End If
					' In HP the amount is packed by VarToCOMP3 into the 8-char field, and
					' COMP3ToVar in FromString reverses it with the same 13 and 2.
					.VpdAmount = QSSHPNET.VarToCOMP3(VpdAmount, 13, 2)
					.VpdAuditDate = QSSHPNET.VBDateToHPUnsignedNum(VpdAuditDate)
					If VpdAuditId Is Nothing Then
						.VpdAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
					Else
						.VpdAuditId = QSSHPNET.VBStrToHPStr(VpdAuditId.PadRight(4), 4)
					End If
					.VpdAuditTime = QSSHPNET.VarToHPUnsignedNum(VpdAuditTime, 8, 0)
					End With
					Return sHPInt.AsString
				Catch e As Exception
					MsgBox("Error in public AsString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End If

		End Function
		
		''' <summary>
		''' Returns a new VP_DETAIL and leaves this instance's data fields unchanged, though the
		''' matching scratch struct is replaced by the parsed record. The format name is matched as
		''' in AsString.
		''' </summary>
		Public Function FromString(str As String, DataFormatString As String) As VP_DETAIL
			Try
				Dim tmp As New VP_DETAIL()
				Dim DataFormatType As String = Trim(UCase(DataFormatString))
				If DataFormatType = "QDBI" Then
					' The nested FromString uses the current sQDBIInt only for its size and type;
					' the parsed result is stored back into it.
					sQDBIInt = sQDBIInt.FromString(str)
					tmp.VpdDiGl = QSSHPNET.DeflateString(sQDBIInt.VpdDiGl, 2, "0")
					tmp.VpdNo = QSSHPNET.HPStrToVBStr(sQDBIInt.VpdNo)
					tmp.VpdDiNoRef = QSSHPNET.DeflateString(sQDBIInt.VpdDiNoRef, 2, "0")
					tmp.VpdWrNo = QSSHPNET.HPStrToVBStr(sQDBIInt.VpdWrNo)
					tmp.VpdDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.VpdDate)
					tmp.VpdSsn = QSSHPNET.HPStrToVBStr(sQDBIInt.VpdSsn)
					tmp.VpdDesc = QSSHPNET.HPStrToVBStr(sQDBIInt.VpdDesc)
					tmp.VpdTransSource = QSSHPNET.HPStrToVBStr(sQDBIInt.VpdTransSource)
					' The amount is decoded at scale 2 and converted to Double; the audit time is
					' decoded at scale 0 and converted to Int32, and that conversion throws if the
					' value is out of Int32 range.
					tmp.VpdAmount = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.VpdAmount, 2), Double)
					tmp.VpdAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.VpdAuditDate)
					tmp.VpdAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.VpdAuditId)
					tmp.VpdAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.VpdAuditTime, 0), Int32)
				Else
					sHPInt = sHPInt.FromString(str)
					tmp.VpdDiGl = QSSHPNET.HPStrToVBStr(sHPInt.VpdDiGl)
					tmp.VpdNo = QSSHPNET.HPStrToVBStr(sHPInt.VpdNo)
					tmp.VpdDiNoRef = QSSHPNET.HPStrToVBStr(sHPInt.VpdDiNoRef)
					tmp.VpdWrNo = QSSHPNET.HPStrToVBStr(sHPInt.VpdWrNo)
					tmp.VpdDate = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.VpdDate)
					tmp.VpdSsn = QSSHPNET.HPStrToVBStr(sHPInt.VpdSsn)
					tmp.VpdDesc = QSSHPNET.HPStrToVBStr(sHPInt.VpdDesc)
					tmp.VpdTransSource = QSSHPNET.HPStrToVBStr(sHPInt.VpdTransSource)
					tmp.VpdAmount = CType(QSSHPNET.COMP3ToVar(sHPInt.VpdAmount, 13, 2), Double)
					tmp.VpdAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.VpdAuditDate)
					tmp.VpdAuditId = QSSHPNET.HPStrToVBStr(sHPInt.VpdAuditId)
					tmp.VpdAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.VpdAuditTime, 0), Int32)
				End If
				Return tmp
			Catch e As Exception
				MsgBox("Error in Public FromString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>VP_DETAIL.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
			End Try
		End Function
		
		''' <summary>
		''' obj is not used: the text always comes from this instance.
		''' </summary>
		Public Function ObjectToString(ByVal obj As IMasterfileRetriever, DataFormatString as String) As String Implements IMasterfileRetriever.ObjectToString
			Return AsString(DataFormatString)
		End Function

		Public Function StringToObject(str As String, DataFormatString as String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			' VP_DETAIL is a structure, so the result is boxed to be returned as
			' IMasterfileRetriever, and callers must cast it back to reach its fields.
			Return FromString (str, DataFormatString)
		End Function

#End Region

	End Structure
End Class
