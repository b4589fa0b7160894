' Converts vendor relationship records between their .NET field values and fixed-width text
' records in one of two layouts, QDBI or HP, chosen by a format string. Each layout has a private
' structure whose character arrays are marshaled one byte per character, so the byte image of the
' structure is the record itself. Writing runs from the public AsString, through QSSHPNET helpers
' that fill the shared sQDBIInt or sHPInt buffer, to that buffer's own AsString. Reading runs from
' the public FromString, through the buffer's FromString, and back through QSSHPNET helpers into a
' new VENDOR_RELATIONSHIP. The two buffers are Shared, so every instance and every call reuses and
' overwrites them, and any failure shows a message box and is then rethrown as an
' ApplicationException.
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS
#Region " Master Files "
	Partial Public Structure VENDOR_RELATIONSHIP : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		' Primary Key 
		' Fields

		Private Structure HPStruct
			''' <summary>
			''' Fields marshal in declaration order, and under the default ANSI character set each
			''' SizeConst is a width in bytes: 2+4+30+8+4+4+4 = 56, which is what GetSize returns
			''' for any format other than QDBI.
			''' </summary>
			<MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
		Friend Dist() As Char
			<MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
		Friend Code() As Char
			<MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> _
		Friend Name() As Char
			<MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
		Friend NameAbbr() As Char
			<MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
		Friend AuditId() As Char
			<MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
		Friend AuditDate() As Char
			<MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
		Friend AuditTime() As Char
			''' <summary>
			''' Produces the record text by copying the structure's marshaled bytes to unmanaged
			''' memory and back, then turning each byte into one character.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim arr(Marshal.SizeOf(Me) - 1) As Byte
					Dim ptr As IntPtr
					' The unmanaged block is exactly the marshaled size, and the Finally frees it
					' even when StructureToPtr or Copy throws.
					ptr = Marshal.AllocHGlobal(size)
					Try
						Marshal.StructureToPtr(Me, ptr, True)
						Marshal.Copy(ptr, arr, 0, size)
					Finally
						Marshal.FreeHGlobal(ptr)
					End Try
					' The byte array is never Nothing here, so the result has one character per
					' byte, 56 for this layout.
					Return ByteArrayToString(arr)
				Catch Excp As Exception
					' The message box is shown before the throw, so the exception reaches the
					' caller only after the box is dismissed; the original message and stack trace
					' are copied into the new exception's text.
					Microsoft.VisualBasic.MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' Returns a new structure and leaves Me unchanged; the public FromString stores the
			''' result back into sHPInt.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					' The text is copied as ANSI and read back field by field in declaration
					' order. str is expected in the same layout, and a shorter str is first padded
					' with spaces to a full record of GetSize characters.
					Dim strptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					' PtrToStructure reads only the marshaled size, so characters past the 56th
					' are ignored: a 60-character string gives the same fields as its first 56.
					Dim UserDefStruct As HPStruct = CType(Marshal.PtrToStructure(strptr, Me.GetType()), HPStruct)
					Marshal.FreeHGlobal(strptr)
					Return UserDefStruct
				Catch Excp As Exception
					Microsoft.VisualBasic.MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' When byteArray is Nothing, this returns arrsize spaces, a blank record of the full
			''' layout width; otherwise it returns one character per byte, made with Chr.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					Dim arrsize As Integer = Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then
						Return New String(Microsoft.VisualBasic.Space(1), arrsize)
					End If
					Dim sb As New System.Text.StringBuilder()
					Dim bit As Byte
                    For Each bit In byteArray
                        sb.Append(Microsoft.VisualBasic.Chr(bit))
                    Next
					Return sb.ToString()
				Catch Excp As Exception
					Microsoft.VisualBasic.MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' UnicodeEncoding writes two bytes per character, little-endian, so "AB" becomes 4
			''' bytes, unlike the one byte per character that ByteArrayToString reads.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim Encoder As New System.Text.UnicodeEncoding()
					Return Encoder.GetBytes(str)
				Catch Excp As Exception
					Microsoft.VisualBasic.MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
				End Try
			End Function
		End Structure
		''' <summary>
		''' Widths are 3+4+30+8+8+8+8 = 69 bytes. AuditDate comes before AuditId here, while
		''' HPStruct puts AuditId first, so the two records differ in field order as well as in
		''' width.
		''' </summary>
		Private Structure QDBIStruct
			<MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
		Friend Dist() As Char
			<MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
		Friend Code() As Char
			<MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> _
		Friend Name() As Char
			<MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
		Friend NameAbbr() As Char
			<MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
		Friend AuditDate() As Char
			<MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
		Friend AuditId() As Char
			<MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
		Friend AuditTime() As Char
			Friend Function AsString() As String
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim arr(Marshal.SizeOf(Me) - 1) As Byte
					Dim ptr As IntPtr
					ptr = Marshal.AllocHGlobal(size)
					Try
						Marshal.StructureToPtr(Me, ptr, True)
						Marshal.Copy(ptr, arr, 0, size)
					Finally
						Marshal.FreeHGlobal(ptr)
					End Try
					Return ByteArrayToString(arr)
				Catch Excp As Exception
					Microsoft.VisualBasic.MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
				End Try
			End Function
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					' The same padding rule as the HP reader applies, with the 69-character QDBI
					' size.
					Dim strptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					' Only 69 bytes are read, so any text after the QDBI record length is ignored.
					Dim UserDefStruct As QDBIStruct = CType(Marshal.PtrToStructure(strptr, Me.GetType()), QDBIStruct)
					Marshal.FreeHGlobal(strptr)
					Return UserDefStruct
				Catch Excp As Exception
					Microsoft.VisualBasic.MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
				End Try
			End Function
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					' The blank-record width comes from the shared QDBI buffer, so a Nothing array
					' yields 69 spaces.
					Dim arrsize As Integer = Marshal.SizeOf(sQDBIInt)
					If byteArray Is Nothing Then
						Return New String(Microsoft.VisualBasic.Space(1), arrsize)
					End If
					Dim sb As New System.Text.StringBuilder()
					Dim bit As Byte
                    For Each bit In byteArray
                        sb.Append(Microsoft.VisualBasic.Chr(bit))
                    Next
					Return sb.ToString()
				Catch Excp As Exception
					Microsoft.VisualBasic.MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
				End Try
			End Function
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim Encoder As New System.Text.UnicodeEncoding()
					Return Encoder.GetBytes(str)
				Catch Excp As Exception
					Microsoft.VisualBasic.MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
				End Try
			End Function
		End Structure
		'New object required for mastefile dictionary in TELTANORDatabaseserver.
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			' The format is trimmed and upper-cased here, so "qdbi" or "QDBI " get the QDBI size.
			' AsString and FromString trim and upper-case the format before comparing.
			If Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.UCase(DataFormatString)) = "QDBI" Then
				Try
					Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
				Catch Excp As Exception
					Microsoft.VisualBasic.MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
				End Try
			Else
				Try
					Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
				Catch Excp As Exception
					Microsoft.VisualBasic.MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
				End Try
			End If
		End Function
		''' <summary>
		''' The Select compares the trimmed, upper-cased format. Anything other than "QDBI",
		''' including an empty string or Nothing, takes the HP branch.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			Select Case Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.UCase(DataFormatString))
				Case "QDBI"
					Try
						' Inside the With, only dotted names refer to the shared buffer; bare
						' names such as Dist and Code are this instance's own fields. Each call
						' overwrites whatever an earlier call on any instance left in the buffer.
						With sQDBIInt
							' A field that is Nothing becomes blanks of the field width, so every
							' position in the record stays fixed. PadRight widens shorter values
							' to the width but never shortens longer ones, which reach the helper
							' whole.
							If Dist Is Nothing Then
								' Dist is the only QDBI text field built with InflateString, with
								' width 3 and the "0" argument; the other text fields go through
								' VBStrToHPStr.
								.Dist = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Microsoft.VisualBasic.Space(3), 3, "0", False)
							Else
								.Dist = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False)
							End If
							If Code Is Nothing Then
								.Code = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4))
							Else
								.Code = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Code.PadRight(4), 4))
							End If
							If Name Is Nothing Then
								.Name = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30))
							Else
								.Name = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30))
							End If
							If NameAbbr Is Nothing Then
								.NameAbbr = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8))
							Else
								.NameAbbr = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8))
							End If
							' AuditId is 8 wide in the QDBI layout and 4 wide in the HP branch
							' below.
							If AuditId Is Nothing Then
								.AuditId = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8))
							Else
								.AuditId = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8))
							End If
							' Audit date and time are encoded by the unsigned-number helpers here,
							' with width 8 and 0 passed for the time, while the HP branch uses the
							' COMP helpers.
							.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
							.AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
						End With
						' Serializes the buffer just filled; the result reflects this call only if
						' no other call changes sHPInt or sQDBIInt in between.
						Return sQDBIInt.AsString
					Catch Excp As Exception
						Microsoft.VisualBasic.MsgBox("Error in public AsString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
						Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
					End Try
				Case Else
					Try
						' HP widths are used here: Dist 2, Code 4, Name 30, NameAbbr 8, AuditId 4.
						With sHPInt
							If Dist Is Nothing Then
								.Dist = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2))
							Else
								.Dist = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2))
							End If
							If Code Is Nothing Then
								.Code = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4))
							Else
								.Code = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Code.PadRight(4), 4))
							End If
							If Name Is Nothing Then
								.Name = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30))
							Else
								.Name = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30))
							End If
							If NameAbbr Is Nothing Then
								.NameAbbr = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8))
							Else
								.NameAbbr = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8))
							End If
							If AuditId Is Nothing Then
								.AuditId = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4))
							Else
								.AuditId = (LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4))
							End If
							' The same date and time inputs as the QDBI branch, but encoded with
							' the COMP helpers into the 4-byte HP fields.
							.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate)
							.AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime, 8, 0)
						End With
						Return sHPInt.AsString
					Catch Excp As Exception
						Microsoft.VisualBasic.MsgBox("Error in public AsString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
						Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
					End Try
			End Select
		End Function
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As VENDOR_RELATIONSHIP
			Try
				' Ret is a new value, and no field of Me is read or changed, so the caller must
				' use the returned structure.
				Dim Ret As New VENDOR_RELATIONSHIP(Nothing)
				Select Case Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.UCase(DataFormatString))
					Case "QDBI"
						' The parsed record is stored back into the shared buffer, replacing what
						' the last AsString call wrote there.
						sQDBIInt = sQDBIInt.FromString(str)
						' DeflateString takes the 3-character QDBI Dist down to width 2 with "0"
						' and True, the reverse of the InflateString call in AsString.
						Ret.Dist = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
						Ret.Code = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code)))
						Ret.Name = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name)))
						Ret.NameAbbr = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr)))
						Ret.AuditId = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId)))
						' The date and time decoders mirror the unsigned-number encoders used for
						' the QDBI layout in AsString.
						Ret.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
						Ret.AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
					Case Else
						' The same record text parsed as QDBI and as HP gives different fields,
						' because the two layouts differ in widths and in field order.
						sHPInt = sHPInt.FromString(str)
						Ret.Dist = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist)))
						Ret.Code = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Code)))
						Ret.Name = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Name)))
						Ret.NameAbbr = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr)))
						Ret.AuditId = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId)))
						' The COMP decoders pair with VBDateToCOMP and VarToCOMP in the HP branch
						' of AsString.
						Ret.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
						Ret.AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
				End Select
				Return Ret
			Catch ex As Exception
				Microsoft.VisualBasic.MsgBox("Error in Public FromString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>VENDOR_RELATIONSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End Function
		''' <summary>
		''' obj is not consulted; the instance this method is called on is serialized.
		''' </summary>
		Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
			Return AsString(DataFormatString)
		End Function
		''' <summary>
		''' The returned structure is boxed as an IMasterfileRetriever, so callers get a copy rather
		''' than a reference to this instance.
		''' </summary>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
			Return FromString(str, DataFormatString)
		End Function
	End Structure
#End Region
End Class
