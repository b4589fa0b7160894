' Converts an M_RCA_LIMIT record between its public fields and a fixed-width string in one of two
' byte layouts, chosen by a format name. "QDBI" selects the wider layout staged in sQDBIInt, and
' any other name selects the 36-character layout staged in sHPInt. Going out, AsString pads each
' public value to its slot width, encodes it through QSSHPNET into the staging structure, then
' marshals that structure to one character per byte. Coming in, FromString marshals the string
' into the same staging structure and decodes each slot into a new M_RCA_LIMIT. ObjectToString and
' StringToObject just forward to these two methods for IMasterfileRetriever callers.
Imports LorroZo.TELTANORNetBase
Partial Public Class RETSYS
	Partial Public Structure M_RCA_LIMIT
		Implements IMasterfileRetriever
		''' <summary>
		''' The format name is trimmed and upper-cased before matching, so " qdbi " picks the QDBI
		''' layout. An empty, null or unrecognised name falls through to the HP layout. A string
		''' must therefore be read back with the same format name it was written with, because the
		''' two layouts differ in width and encoding.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
			Dim ReturnString As String
			' - - move public data to internal structure
			Select Case Trim(UCase(DataFormatString))
				Case "QDBI"
					Try
						' - - - - - - - - Begin Code for Structured Item: [sQDBIInt];
						With sQDBIInt
							' - - - - - - - - Begin Code for Non-Scalar Items;
							If MrlDiNo IsNot Nothing Then
								' Each text field is padded before encoding, so a null becomes all
								' spaces and a short value is right-padded. For example, MrlDiNo
								' "7" becomes "7" plus two spaces before InflateString fills it to
								' 3 with "0".
								.MrlDiNo = QSSHPNET.InflateString(MrlDiNo.PadRight(3), 3, "0", False)
							Else
								.MrlDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
							End If
							If MrlYrNo IsNot Nothing Then
								.MrlYrNo = QSSHPNET.InflateString(MrlYrNo.PadRight(4), 4, "0", False)
							Else
								.MrlYrNo = QSSHPNET.InflateString(Space(4), 4, "0", False)
							End If
							If MrlRs IsNot Nothing Then
								' MrlRs, MrlAc, MrlClass, MrlUnitType and MrlPeriodType have the
								' same widths in both layouts (2, 2, 2, 1, 1) and go through
								' VBStrToHPStr either way.
								.MrlRs = QSSHPNET.VBStrToHPStr(MrlRs.PadRight(2), 2)
							Else
								.MrlRs = QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If MrlAc IsNot Nothing Then
								.MrlAc = QSSHPNET.VBStrToHPStr(MrlAc.PadRight(2), 2)
							Else
								.MrlAc = QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If MrlClass IsNot Nothing Then
								.MrlClass = QSSHPNET.VBStrToHPStr(MrlClass.PadRight(2), 2)
							Else
								.MrlClass = QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If MrlUnitType IsNot Nothing Then
								.MrlUnitType = QSSHPNET.VBStrToHPStr(MrlUnitType.PadRight(1), 1)
							Else
								.MrlUnitType = QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If MrlPeriodType IsNot Nothing Then
								.MrlPeriodType = QSSHPNET.VBStrToHPStr(MrlPeriodType.PadRight(1), 1)
							Else
								.MrlPeriodType = QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							' - - - - - - - - End Code for Non-Scalar Items
							.MrlLimitAmount = QSSHPNET.VarToQDBISignedNum(MrlLimitAmount, 5, 2)
							' MrlRfuAmounts must hold at least two elements. A null or one-element
							' array throws here, and the Catch below turns that into the message
							' box and an ApplicationException.
							.MrlRfuAmounts_1 = QSSHPNET.VarToQDBISignedNum(MrlRfuAmounts(0), 5, 2)
							.MrlRfuAmounts_2 = QSSHPNET.VarToQDBISignedNum(MrlRfuAmounts(1), 5, 2)
							' - - - - - - - - Begin Code for Non-Scalar Items;
							If MrlAuditId IsNot Nothing Then
								' PadRight never shortens a value, so an audit id longer than 8
								' characters is passed whole, and any cutting to the slot is left
								' to VBStrToHPStr.
								.MrlAuditId = QSSHPNET.VBStrToHPStr(MrlAuditId.PadRight(8), 8)
							Else
								.MrlAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
							End If
							' Audit date and time are numeric encodings rather than padded text,
							' so they take no null check and are passed straight to the
							' converters.
							.MrlAuditDate = QSSHPNET.VBDateToHPUnsignedNum(MrlAuditDate)
							.MrlAuditTime = QSSHPNET.VarToHPUnsignedNum(MrlAuditTime, 8, 0)
							' - - - - - - - - End Code for Non-Scalar Items
							' - - - - - - - - End Code for Structured Item: [sQDBIInt]
						End With
						' The record text is the marshalled bytes of sQDBIInt, one character per
						' byte, in field declaration order.
						ReturnString = sQDBIInt.AsString()
					Catch ex As Exception
						' The error is first shown in a modal message box, which blocks until
						' dismissed. It is then rethrown as an ApplicationException whose text
						' carries the original message and stack trace. The original exception
						' object is not attached as an inner exception.
						MsgBox("Error in public AsString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
						Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					End Try
				' Every other format name, including an empty one, writes the HP layout.
				Case Else
					Try
						' - - - - - - - - Begin Code for Structured Item: [sHPInt];
						With sHPInt
							' - - - - - - - - Begin Code for Non-Scalar Items;
							If MrlDiNo IsNot Nothing Then
								' In this layout MrlDiNo and MrlYrNo are plain 2-character
								' strings, unlike the zero-filled 3- and 4-character QDBI slots.
								.MrlDiNo = QSSHPNET.VBStrToHPStr(MrlDiNo.PadRight(2), 2)
							Else
								.MrlDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If MrlYrNo IsNot Nothing Then
								.MrlYrNo = QSSHPNET.VBStrToHPStr(MrlYrNo.PadRight(2), 2)
							Else
								.MrlYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If MrlRs IsNot Nothing Then
								.MrlRs = QSSHPNET.VBStrToHPStr(MrlRs.PadRight(2), 2)
							Else
								.MrlRs = QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If MrlAc IsNot Nothing Then
								.MrlAc = QSSHPNET.VBStrToHPStr(MrlAc.PadRight(2), 2)
							Else
								.MrlAc = QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If MrlClass IsNot Nothing Then
								.MrlClass = QSSHPNET.VBStrToHPStr(MrlClass.PadRight(2), 2)
							Else
								.MrlClass = QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If MrlUnitType IsNot Nothing Then
								.MrlUnitType = QSSHPNET.VBStrToHPStr(MrlUnitType.PadRight(1), 1)
							Else
								.MrlUnitType = QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If MrlPeriodType IsNot Nothing Then
								.MrlPeriodType = QSSHPNET.VBStrToHPStr(MrlPeriodType.PadRight(1), 1)
							Else
								.MrlPeriodType = QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							' - - - - - - - - End Code for Non-Scalar Items
							.MrlLimitAmount = QSSHPNET.VarToCOMP3(MrlLimitAmount, 5, 2)
							' The amounts are packed by VarToCOMP3 into 4-character slots. The
							' limit and both MrlRfuAmounts entries use the same 5, 2 arguments as
							' the QDBI path.
							.MrlRfuAmounts_1 = QSSHPNET.VarToCOMP3(MrlRfuAmounts(0), 5, 2)
							.MrlRfuAmounts_2 = QSSHPNET.VarToCOMP3(MrlRfuAmounts(1), 5, 2)
							' - - - - - - - - Begin Code for Non-Scalar Items;
							If MrlAuditId IsNot Nothing Then
								' The audit id slot is 4 characters here, half its QDBI width.
								.MrlAuditId = QSSHPNET.VBStrToHPStr(MrlAuditId.PadRight(4), 4)
							Else
								.MrlAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
							End If
							' The date and time are encoded by the COMP converters into
							' 4-character slots each.
							.MrlAuditDate = QSSHPNET.VBDateToCOMP(MrlAuditDate)
							.MrlAuditTime = QSSHPNET.VarToCOMP(MrlAuditTime, 8, 0)
							' - - - - - - - - End Code for Non-Scalar Items
							' - - - - - - - - End Code for Structured Item: [sHPInt]
						End With
						' sHPInt marshals to the 36 characters of HPStruct.
						ReturnString = sHPInt.AsString()
					Catch ex As Exception
						MsgBox("Error in public AsString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
						Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					End Try
			End Select
			Return ReturnString
		End Function
		''' <summary>
		''' Returns a new M_RCA_LIMIT built from str. As a side effect it also overwrites the
		''' staging field (sQDBIInt or sHPInt) of the instance it is called on. Format selection
		''' matches AsString.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_RCA_LIMIT
			Try
				' The amount slots below are assigned by index, so this structure must already
				' hold a two-element MrlRfuAmounts array after construction.
				Dim ReturnStruct As New M_RCA_LIMIT(Nothing)
				Select Case Trim(UCase(DataFormatString))
					Case "QDBI"
						' The parsed record stays in sQDBIInt after this call, replacing whatever
						' AsString last staged there.
						sQDBIInt = sQDBIInt.FromString(str)
						With ReturnStruct
							' - - - - - - - - Begin Code for Scalar Items
							.MrlDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.MrlDiNo), 2, "0", True)
							.MrlYrNo = QSSHPNET.DeflateString(New String(sQDBIInt.MrlYrNo), 2, "0", True)
							.MrlRs = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrlRs))
							.MrlAc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrlAc))
							.MrlClass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrlClass))
							.MrlUnitType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrlUnitType))
							.MrlPeriodType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrlPeriodType))
							' QDBISignedNumToVar gets the same 2 used as the second argument when
							' encoding the amounts.
							.MrlLimitAmount = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MrlLimitAmount), 2)
							.MrlRfuAmounts(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MrlRfuAmounts_1), 2)
							.MrlRfuAmounts(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MrlRfuAmounts_2), 2)
							.MrlAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrlAuditId))
							' The 8-character unsigned-number slots are decoded back into a date
							' and a time value.
							.MrlAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MrlAuditDate))
							.MrlAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MrlAuditTime), 0)
							' - - - - - - - - End Code for Scalar Items
						End With
					Case Else
						' The parsed record stays in sHPInt after this call.
						sHPInt = sHPInt.FromString(str)
						With ReturnStruct
							' - - - - - - - - Begin Code for Scalar Items
							.MrlDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.MrlDiNo))
							.MrlYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.MrlYrNo))
							.MrlRs = QSSHPNET.HPStrToVBStr(New String(sHPInt.MrlRs))
							.MrlAc = QSSHPNET.HPStrToVBStr(New String(sHPInt.MrlAc))
							.MrlClass = QSSHPNET.HPStrToVBStr(New String(sHPInt.MrlClass))
							.MrlUnitType = QSSHPNET.HPStrToVBStr(New String(sHPInt.MrlUnitType))
							.MrlPeriodType = QSSHPNET.HPStrToVBStr(New String(sHPInt.MrlPeriodType))
							' COMP3ToVar takes the same 5, 2 arguments that VarToCOMP3 used, so
							' the packed amounts decode on the scale they were written with.
							.MrlLimitAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.MrlLimitAmount), 5, 2)
							.MrlRfuAmounts(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.MrlRfuAmounts_1), 5, 2)
							.MrlRfuAmounts(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.MrlRfuAmounts_2), 5, 2)
							.MrlAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.MrlAuditId))
							' The 4-character COMP slots are decoded into the audit date and time.
							.MrlAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.MrlAuditDate))
							.MrlAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.MrlAuditTime), 0)
							' - - - - - - - - End Code for Scalar Items
						End With
				End Select
				' Errors from either branch, including a null MrlRfuAmounts on the new structure,
				' reach the single Catch below.
				Return ReturnStruct
			Catch ex As Exception
				MsgBox("Error in Public FromString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
			End Try
		End Function
		''' <summary>
		''' The obj argument is ignored; the record serialised is always the instance this method is
		''' called on.
		''' </summary>
		Public Function ObjectToString(obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
			Return AsString(DataFormatString)
		End Function
		''' <summary>
		''' Returns a boxed copy of the new structure. The instance called on also has its staging
		''' field replaced by the parse.
		''' </summary>
		Public Function StringToObject(str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			Return FromString(str, DataFormatString)
		End Function
		''' <summary>
		''' Fields marshal sequentially in declaration order, each Char as one ANSI byte, for 36
		''' bytes in total. Reordering or resizing a field changes the record layout, and the widths
		''' used in AsString and FromString must change with it.
		''' </summary>
		Private Structure HPStruct
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MrlDiNo() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MrlYrNo() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MrlRs() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MrlAc() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MrlClass() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MrlUnitType() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MrlPeriodType() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MrlLimitAmount() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MrlRfuAmounts_1() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MrlRfuAmounts_2() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MrlAuditId() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MrlAuditDate() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MrlAuditTime() As Char
			''' <summary>
			''' Copies this structure into a block of unmanaged memory of its marshalled size, then
			''' copies that block back into a managed byte array. The Finally frees the block even
			''' if either copy throws.
			''' </summary>
			Friend Function AsString() As String
				Dim ReturnString As String
				Try
					' - - - - - - - - Calculate length of string here
					Dim tempLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim tempHPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(tempLength)
					Try
						' Each Char array is written as exactly its SizeConst bytes, which is why
						' the callers pad every value to its slot width first.
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, tempHPtr, True)
						Runtime.InteropServices.Marshal.Copy(tempHPtr, byteArray, 0, tempLength)
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(tempHPtr)
					End Try
					' Each byte becomes one character, so the returned string is as long as the
					' marshalled size.
					ReturnString = ByteArrayToString(byteArray)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
				Return ReturnString
			End Function
			''' <summary>
			''' Only the size and type of Me are used; the fields of the returned structure come
			''' entirely from str.
			''' </summary>
			Friend Function FromString(ByVal str As String) As M_RCA_LIMIT.HPStruct
				Try
					Dim Size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' A null str is passed on unpadded. A longer str is not cut here, but only the
					' first 36 bytes of its ANSI copy are read. For a 40-character input, the last
					' 4 characters are ignored.
					Dim tempStr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
					' PtrToStructure reads the full record size from the ANSI copy of str, so a
					' shorter str is first padded with spaces to the 36 characters of this layout.
					Dim Answer As M_RCA_LIMIT.HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(tempStr, Me.GetType), M_RCA_LIMIT.HPStruct)
					' The unmanaged copy is released only after PtrToStructure has produced its
					' managed result.
					System.Runtime.InteropServices.Marshal.FreeHGlobal(tempStr)
					Return Answer
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function
			''' <summary>
			''' A null array yields spaces as long as the marshalled size of sHPInt. Otherwise each
			''' byte becomes one character through Chr, so the bytes 65, 66 give "AB".
			''' </summary>
			Private Shared Function ByteArrayToString(byteArray() As Byte) As String
				Dim ReturnString As String
				Try
					Dim Len As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then
						ReturnString = New String(CChar(Space(1)), Len)
						Return ReturnString
					End If
					Dim TempString As String = ""
					For Each Ch As Byte In byteArray
						TempString = TempString & Chr(Ch).ToString
					Next Ch
					ReturnString = TempString
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
				Return ReturnString
			End Function
			''' <summary>
			''' UnicodeEncoding gives two bytes per character, low byte first, so "AB" becomes 65,
			''' 0, 66, 0. That is twice the one-byte-per-character width used by ByteArrayToString.
			''' A null str makes GetBytes throw, and the Catch rethrows it as an
			''' ApplicationException.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
					Dim byteArray() As Byte = enc.GetBytes(str)
					Return byteArray
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function
		End Structure
		Partial Private Structure QDBIStruct
			''' <summary>
			''' These widths are the QDBI layout: MrlDiNo is 3 and MrlYrNo is 4, and the amount,
			''' audit id, date and time slots are 8 characters each. Declaration order fixes where
			''' each field sits in the record string.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend MrlDiNo() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MrlYrNo() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MrlRs() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MrlAc() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MrlClass() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MrlUnitType() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MrlPeriodType() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MrlLimitAmount() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MrlRfuAmounts_1() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MrlRfuAmounts_2() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MrlAuditId() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MrlAuditDate() As Char
			<System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MrlAuditTime() As Char
			''' <summary>
			''' Uses the same allocate, marshal, copy and free sequence as HPStruct.AsString, sized
			''' by this structure's own marshalled length.
			''' </summary>
			Friend Function AsString() As String
				Dim ReturnString As String
				Try
					' - - - - - - - - Calculate length of string here
					Dim tempLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim tempHPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(tempLength)
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, tempHPtr, True)
						Runtime.InteropServices.Marshal.Copy(tempHPtr, byteArray, 0, tempLength)
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(tempHPtr)
					End Try
					' The bytes become the record string one character per byte.
					ReturnString = ByteArrayToString(byteArray)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
				Return ReturnString
			End Function
		End Structure
	End Structure
End Class
