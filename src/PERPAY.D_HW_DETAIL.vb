' Converts one detail record between its in-memory fields and a fixed-width text record in one of
' two layouts, chosen by a format name: "QDBI" selects the QDBI layout and any other name selects
' the HP layout. AsString converts each field to its column width and copies it into the shared
' sQDBIInt or sHPInt buffer. That nested structure then marshals the buffer into a byte block and
' turns it into one character per byte. FromString runs the reverse path: it reads the text into a
' nested structure and converts each column back into a new D_HW_DETAIL. GetSize reports the
' record length for either layout, and the IMasterfileRetriever methods forward to AsString and
' FromString.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

	Partial Public Structure D_HW_DETAIL
		Implements TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' The name is trimmed and upper-cased first, so lower case or padded "qdbi" also selects
		''' the QDBI layout. Any other value returns the HP record size.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					' The QDBI columns add up to 3+9+2+2+512+8+8+8 = 552 characters, and each Char
					' is marshalled as one ANSI byte by default, so this returns 552.
					Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					' Each failure is shown in a message box and then rethrown as an
					' ApplicationException carrying the same text, so callers still receive the
					' error.
					MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				Try
					' The HP columns add up to 2+1+9+2+1+9+2+2+200+4+4+4 = 240 characters, so this
					' returns 240.
					Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If
		End Function
		''' <summary>
		''' Every column of the chosen layout is rewritten on each call, so no value from an earlier
		''' record carries over in the shared buffer.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
			' The format name is trimmed and upper-cased, so " qdbi" picks the QDBI layout; every
			' other name falls through to the HP layout.
			Select Case Trim(UCase(DataFormatString))
				Case "QDBI"
					Try
						With sQDBIInt
							' Text fields follow one pattern: a Nothing value becomes blanks of
							' the column width, and a short value is right-padded with spaces,
							' e.g. DhwType "A" becomes "A " before conversion.
							If DhwDiSsn IsNot Nothing Then
								' In QDBI the DiSsn column is three characters wide, so the value
								' is padded to 3 and passed to InflateString with "0" and False;
								' the HP layout stores it in a two-character column.
								.DhwDiSsn = InflateString(DhwDiSsn.PadRight(3), 3, "0", False).ToCharArray
							Else
								.DhwDiSsn = InflateString(Space(3), 3, "0", False).ToCharArray
							End If
							' Numeric columns go through VarToHPUnsignedNum with the column width,
							' here 9 to match the nine-character DhwSsn column.
							.DhwSsn = VarToHPUnsignedNum(DhwSsn, 9, 0).ToCharArray
							If DhwSeq IsNot Nothing Then
								.DhwSeq = VBStrToHPStr(DhwSeq.PadRight(2), 2).ToCharArray
							Else
								.DhwSeq = VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							If DhwType IsNot Nothing Then
								.DhwType = VBStrToHPStr(DhwType.PadRight(2), 2).ToCharArray
							Else
								.DhwType = VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							If DhwData IsNot Nothing Then
								' The QDBI work area is 512 characters wide, against 200 in the HP
								' layout.
								.DhwData = VBStrToHPStr(DhwData.PadRight(512), 512).ToCharArray
							Else
								.DhwData = VBStrToHPStr(Space(512), 512).ToCharArray
							End If
							If DhwAuditId IsNot Nothing Then
								.DhwAuditId = VBStrToHPStr(DhwAuditId.PadRight(8), 8).ToCharArray
							Else
								.DhwAuditId = VBStrToHPStr(Space(8), 8).ToCharArray
							End If
							' QDBI keeps the audit date and time as eight-character unsigned
							' numbers, where the HP branch below uses four-character COMP columns.
							.DhwAuditDate = VBDateToHPUnsignedNum(DhwAuditDate).ToCharArray
							.DhwAuditTime = VarToHPUnsignedNum(DhwAuditTime, 8, 0).ToCharArray
						End With
						' sQDBIInt.AsString marshals the filled buffer and returns one character
						' per byte, 552 in all.
						Return sQDBIInt.AsString()
					Catch ex As Exception
						MsgBox("Error in public AsString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
						Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try
				' The HP layout carries DhwSsn0, DhwDiSeq, DhwSsnSeq0 and DhwSsnSeq, which have no
				' QDBI column, so only this branch writes them.
				Case Else
					Try
						With sHPInt
							If DhwDiSsn IsNot Nothing Then
								.DhwDiSsn = VBStrToHPStr(DhwDiSsn.PadRight(2), 2).ToCharArray
							Else
								.DhwDiSsn = VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							' DhwSsn0 and DhwSsnSeq0 are one-digit numeric columns placed just
							' before their nine-digit counterparts.
							.DhwSsn0 = VarToHPUnsignedNum(DhwSsn0, 1, 0).ToCharArray
							.DhwSsn = VarToHPUnsignedNum(DhwSsn, 9, 0).ToCharArray
							If DhwDiSeq IsNot Nothing Then
								.DhwDiSeq = VBStrToHPStr(DhwDiSeq.PadRight(2), 2).ToCharArray
							Else
								.DhwDiSeq = VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							.DhwSsnSeq0 = VarToHPUnsignedNum(DhwSsnSeq0, 1, 0).ToCharArray
							.DhwSsnSeq = VarToHPUnsignedNum(DhwSsnSeq, 9, 0).ToCharArray
							If DhwSeq IsNot Nothing Then
								.DhwSeq = VBStrToHPStr(DhwSeq.PadRight(2), 2).ToCharArray
							Else
								.DhwSeq = VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							If DhwType IsNot Nothing Then
								.DhwType = VBStrToHPStr(DhwType.PadRight(2), 2).ToCharArray
							Else
								.DhwType = VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							If DhwData IsNot Nothing Then
								.DhwData = VBStrToHPStr(DhwData.PadRight(200), 200).ToCharArray
							Else
								.DhwData = VBStrToHPStr(Space(200), 200).ToCharArray
							End If
							If DhwAuditId IsNot Nothing Then
								.DhwAuditId = VBStrToHPStr(DhwAuditId.PadRight(4), 4).ToCharArray
							Else
								.DhwAuditId = VBStrToHPStr(Space(4), 4).ToCharArray
							End If
							' The audit date and time are written with VBDateToCOMP and VarToCOMP
							' into the four-character columns of HPStruct.
							.DhwAuditDate = VBDateToCOMP(DhwAuditDate).ToCharArray
							.DhwAuditTime = VarToCOMP(DhwAuditTime, 8, 0).ToCharArray
						End With
						Return sHPInt.AsString()
					Catch ex As Exception
						MsgBox("Error in public AsString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
						Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try
			End Select
		End Function
	''' <summary>
	''' Builds and returns a new D_HW_DETAIL and leaves the instance it is called on unchanged,
	''' though the parsed record overwrites the shared sQDBIInt or sHPInt buffer. Fields with no
	''' column in the chosen layout keep their default values.
	''' </summary>
	Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_HW_DETAIL
		Try
			Dim tStruct As New D_HW_DETAIL
			Select Case Trim(UCase(DataFormatString))
				Case "QDBI"
					' The raw text is first read into the QDBI structure; each column is then
					' turned back into a field, reversing the conversions in AsString.
					sQDBIInt = sQDBIInt.FromString(str)
					' DeflateString is called with width 2 and "0", pairing with the
					' three-character InflateString step in AsString.
					tStruct.DhwDiSsn = DeflateString(New String(sQDBIInt.DhwDiSsn), 2, "0", True)
					tStruct.DhwSsn = HPUnsignedNumToVar(New String(sQDBIInt.DhwSsn), 0)
					' QDBI has no separate DiSeq or SsnSeq columns, so DhwDiSeq and DhwSsnSeq are
					' read from the same DiSsn and Ssn columns as DhwDiSsn and DhwSsn.
					tStruct.DhwDiSeq = DeflateString(New String(sQDBIInt.DhwDiSsn), 2, "0", True)
					tStruct.DhwSsnSeq = HPUnsignedNumToVar(New String(sQDBIInt.DhwSsn), 0)
					tStruct.DhwSeq = HPStrToVBStr(New String(sQDBIInt.DhwSeq))
					tStruct.DhwType = HPStrToVBStr(New String(sQDBIInt.DhwType))
					tStruct.DhwData = HPStrToVBStr(New String(sQDBIInt.DhwData))
					tStruct.DhwAuditId = HPStrToVBStr(New String(sQDBIInt.DhwAuditId))
					' The eight-character audit date is read with HPUnsignedNumToVBDate and the
					' time with HPUnsignedNumToVar.
					tStruct.DhwAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.DhwAuditDate))
					tStruct.DhwAuditTime = HPUnsignedNumToVar(New String(sQDBIInt.DhwAuditTime), 0)
				Case Else
					' In the HP layout all twelve columns map one to one onto fields, with COMP
					' decoding for the audit date and time.
					sHPInt = sHPInt.FromString(str)
					tStruct.DhwDiSsn = HPStrToVBStr(New String(sHPInt.DhwDiSsn))
					tStruct.DhwSsn0 = HPUnsignedNumToVar(New String(sHPInt.DhwSsn0), 0)
					tStruct.DhwSsn = HPUnsignedNumToVar(New String(sHPInt.DhwSsn), 0)
					tStruct.DhwDiSeq = HPStrToVBStr(New String(sHPInt.DhwDiSeq))
					tStruct.DhwSsnSeq0 = HPUnsignedNumToVar(New String(sHPInt.DhwSsnSeq0), 0)
					tStruct.DhwSsnSeq = HPUnsignedNumToVar(New String(sHPInt.DhwSsnSeq), 0)
					tStruct.DhwSeq = HPStrToVBStr(New String(sHPInt.DhwSeq))
					tStruct.DhwType = HPStrToVBStr(New String(sHPInt.DhwType))
					tStruct.DhwData = HPStrToVBStr(New String(sHPInt.DhwData))
					tStruct.DhwAuditId = HPStrToVBStr(New String(sHPInt.DhwAuditId))
					tStruct.DhwAuditDate = COMPToVBDate(New String(sHPInt.DhwAuditDate))
					tStruct.DhwAuditTime = COMPToVar(New String(sHPInt.DhwAuditTime), 0)
			End Select
			Return tStruct
		Catch ex As Exception
			MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
		End Try
	End Function

		''' <summary>
		''' obj is not used; the record written is always the instance this method is called on.
		''' </summary>
		Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
			Return AsString(DataFormatString)
		End Function

		''' <summary>
		''' Returns a new record parsed from str as the interface type; the receiver keeps its own
		''' field values.
		''' </summary>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
			Return FromString(str, DataFormatString)
		End Function

		''' <summary>
		''' Fixed HP record layout in which each field is a Char array marshalled inline, with its
		''' width in sizeconst. The declaration order of these fields is the order of the columns in
		''' the text.
		''' </summary>
		Private Structure HPStruct
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
			Friend DhwDiSsn() As Char ' In SSN
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
			Friend DhwSsn0() As Char ' In SSN
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> _
			Friend DhwSsn() As Char ' In SSN
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
			Friend DhwDiSeq() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
			Friend DhwSsnSeq0() As Char ' In SSN SEQ
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> _
			Friend DhwSsnSeq() As Char ' In SSN SEQ
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
			Friend DhwSeq() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
			Friend DhwType() As Char ' Table lookup (SYSTAB01)
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=200)> _
			Friend DhwData() As Char ' Work Area
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
			Friend DhwAuditId() As Char ' Mgr Override Entry Identifier
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
			Friend DhwAuditDate() As Char ' Transaction Date
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
			Friend DhwAuditTime() As Char ' Time Of Day
			Friend Function AsString() As String
				Dim mystring As String
				Try
					' The record goes through unmanaged memory because StructureToPtr applies the
					' sizeconst widths and lays the arrays end to end; the bytes are then copied
					' back into a managed array.
					Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim myArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim myBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myBuffer, True)
						System.Runtime.InteropServices.Marshal.Copy(myBuffer, myArray, 0, size)
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(myBuffer)
					End Try

					' Each byte becomes one character, so the string is exactly size characters
					' long, 240 for this layout.
					mystring = ByteArrayToString(myArray)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
				Return mystring
			End Function

			''' <summary>
			''' StringToHGlobalAnsi copies str as ANSI text. PtrToStructure then reads one whole
			''' record from that copy, so a shorter str is first padded with spaces to the record
			''' length.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' A str longer than the record is copied whole, and PtrToStructure reads only
					' the first size bytes of it.
					Dim tBuffer As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					' PtrToStructure builds a new HPStruct from those bytes, so the receiver
					' itself is left unchanged.
					Dim returnValue As HPStruct = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(tBuffer, Me.GetType), HPStruct)
					System.Runtime.InteropServices.Marshal.FreeHGlobal(tBuffer)
					Return returnValue
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Chr maps each byte to one character, keeping the string the same length as the byte
			''' array. A Nothing array yields a blank string of the HP record length, 240 spaces.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then
						Return New String(CChar(Space(1)), size)
					Else
						Dim builder As New StringBuilder()
						For Each b As Byte In byteArray
							builder.Append(Chr(b))
						Next b
						Return builder.ToString
					End If
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' UnicodeEncoding yields UTF-16 little-endian bytes, two per character, so "AB" gives
			''' four bytes; this is not the one-byte-per-character form that ByteArrayToString
			''' reads.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As New System.Text.UnicodeEncoding()
					Return encoding.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try

			End Function
		End Structure

		Partial Private Structure QDBIStruct
			''' <summary>
			''' Fixed QDBI record layout: it is wider than HPStruct and has no one-digit, DiSeq or
			''' SsnSeq columns. Field order here is also column order in the text.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
			Friend DhwDiSsn() As Char ' In SSN
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> _
			Friend DhwSsn() As Char ' In SSN
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
			Friend DhwSeq() As Char
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
			Friend DhwType() As Char ' Table lookup (SYSTAB01)
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=512)> _
			Friend DhwData() As Char ' Work Area
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
			Friend DhwAuditId() As Char ' Mgr Override Entry Identifier
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
			Friend DhwAuditDate() As Char ' Transaction Date
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
			Friend DhwAuditTime() As Char ' Time Of Day
			''' <summary>
			''' Follows the same marshal-and-copy path as HPStruct.AsString, producing 552
			''' characters for one QDBI record.
			''' </summary>
			Friend Function AsString() As String
				Dim mystring As String
				Try
					Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim myArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim myBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myBuffer, True)
						System.Runtime.InteropServices.Marshal.Copy(myBuffer, myArray, 0, size)
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(myBuffer)
					End Try

					mystring = ByteArrayToString(myArray)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
				Return mystring
			End Function

			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' As in HPStruct.FromString, a shorter str is padded with spaces to one full
					' QDBI record.
					Dim tBuffer As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					' Reads exactly one QDBI record from the start of the buffer into a new
					' QDBIStruct, leaving the receiver unchanged.
					Dim returnValue As QDBIStruct = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(tBuffer, Me.GetType), QDBIStruct)
					System.Runtime.InteropServices.Marshal.FreeHGlobal(tBuffer)
					Return returnValue
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

		End Structure

	End Structure

End Class
