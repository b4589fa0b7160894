' Converts a PERS record between its field values and a fixed-width record string in one of two
' encodings, chosen by a format name: "QDBI", or anything else, which selects the HP layout.
' AsString packs each field through the shared conversion helpers into a staging structure held by
' this instance (sQDBIInt or sHPInt), then takes that structure's own string. FromString runs the
' reverse: it loads the same staging structure from the string and unpacks each field into a new
' PERS. Text fields are padded to fixed widths, and the amounts use signed-number or COMP-3
' encodings. The two IMasterfileRetriever methods at the end forward to these.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

	' Masterfile structure for PERS

	Partial Public Structure PERS
		Implements IMasterfileRetriever

		'*************
		' HP Variables
		'*************

		Partial Private Structure HPStruct
			''' <summary>
			''' Structures are laid out sequentially, so the order and SizeConst widths of these 20
			''' arrays define the HP record: 68 character positions in exactly this order.
			''' Reordering or resizing a field shifts every field after it.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn0() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SeqNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetAcctCode() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ServMonth() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ServYear() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetPayCode() As Char
			''' <summary>
			''' Each four-wide field holds the COMP-3 or COMP output written by the HP branch of the
			''' public AsString, so its width must agree with what those helpers return.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RetBaseSalary() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RetGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RetRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetContCode() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RetContAmt() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SurvBen() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BoContCode() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BoContAmt() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WorkSched() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

			''' <summary>
			''' Marshals this structure into unmanaged memory and copies those bytes back out, so
			''' the fixed-layout fields become one flat record that ByteArrayToString turns into a
			''' string.
			''' </summary>
			Friend Function AsString() As String
				Try
					' Marshal.SizeOf gives the unmanaged size of the declared layout, so the
					' allocation and the byte buffer are each exactly one record long.
					Dim HPLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim Buf(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

					'get marshalled value pointer
					Dim ptrchar As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(HPLen)
					' The inner Finally frees the unmanaged block even when StructureToPtr or Copy
					' throws.
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrchar, True)

						'copy marshalled value to byte array
						System.Runtime.InteropServices.Marshal.Copy(ptrchar, Buf, 0, HPLen)

						'free pointer memory
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrchar)
					End Try

					'convert byte array back to string 
					'and return it
					AsString = ByteArrayToString(Buf)
				Catch excpt As Exception
					' The error is first shown in a message box and then rethrown as an
					' ApplicationException carrying the same text. Only the message and stack
					' trace text of the original exception go forward.
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PERS.  message>" + excpt.Message.ToString + "<stacktrace>" + excpt.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PERS.  message>" + excpt.Message.ToString + "<stacktrace>" + excpt.StackTrace.ToString)
				End Try
			End Function 'end internal asstring

		End Structure

		'These fields are Database Independent

		'Database independent version of the AsString method
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			' Trim and UCase ignore case and surrounding blanks, so " qdbi " selects QDBI. Any
			' other value, including an empty string, selects the HP layout.
			Dim FN As String = Trim(UCase(DataFormatString))

			If FN = "QDBI" Then
				'pack the var data into the qdbi structure
				'*********************
				'Pack data in for QDBI 
				'*********************
				Try
					' With on the instance field writes into this PERS's own sQDBIInt, so each
					' call overwrites that staging copy before its string is taken.
					With sQDBIInt
						' Ssn0 is not packed on this path. Only Ssn goes in, as nine unsigned
						' digits with no decimals.
						.Ssn = CType(VarToHPUnsignedNum(Ssn, 9, 0), Char())
						If Not DiNo Is Nothing Then
							' DiNo is widened to three characters here, versus two on the HP path,
							' using InflateString with a "0" fill. FromString narrows it back to
							' two with DeflateString.
							.DiNo = CType(InflateString(DiNo.PadRight(3), 3, "0", False), Char())
						Else
							.DiNo = CType(InflateString(Space(3), 3, "0", False), Char())
						End If
						' Every text field follows this pattern: Nothing becomes blanks of the
						' field width, and a short value is right-padded, so SeqNo "12" reaches
						' VBStrToHPStr as "12  ". PadRight never shortens, so a value longer than
						' the width is passed on unchanged.
						If Not SeqNo Is Nothing Then
							.SeqNo = CType(VBStrToHPStr(SeqNo.PadRight(4), 4), Char())
						Else
							.SeqNo = CType(VBStrToHPStr(Space(4), 4), Char())
						End If
						If Not RetAcctCode Is Nothing Then
							.RetAcctCode = CType(VBStrToHPStr(RetAcctCode.PadRight(2), 2), Char())
						Else
							.RetAcctCode = CType(VBStrToHPStr(Space(2), 2), Char())
						End If
						If Not ServMonth Is Nothing Then
							.ServMonth = CType(VBStrToHPStr(ServMonth.PadRight(2), 2), Char())
						Else
							.ServMonth = CType(VBStrToHPStr(Space(2), 2), Char())
						End If
						If Not ServYear Is Nothing Then
							.ServYear = CType(VBStrToHPStr(ServYear.PadRight(2), 2), Char())
						Else
							.ServYear = CType(VBStrToHPStr(Space(2), 2), Char())
						End If
						If Not RetPayCode Is Nothing Then
							.RetPayCode = CType(VBStrToHPStr(RetPayCode.PadRight(2), 2), Char())
						Else
							.RetPayCode = CType(VBStrToHPStr(Space(2), 2), Char())
						End If
						' Amounts go through VarToQDBISignedNum with 5 and 2 here, and through
						' VarToCOMP3 with the same arguments on the HP path. FromString reads each
						' amount back with the matching decoder and scale 2.
						.RetBaseSalary = CType(VarToQDBISignedNum(RetBaseSalary, 5, 2), Char())
						.RetGross = CType(VarToQDBISignedNum(RetGross, 5, 2), Char())
						.RetRate = CType(VarToQDBISignedNum(RetRate, 5, 2), Char())
						If Not RetContCode Is Nothing Then
							.RetContCode = CType(VBStrToHPStr(RetContCode.PadRight(2), 2), Char())
						Else
							.RetContCode = CType(VBStrToHPStr(Space(2), 2), Char())
						End If
						.RetContAmt = CType(VarToQDBISignedNum(RetContAmt, 5, 2), Char())
						.SurvBen = CType(VarToQDBISignedNum(SurvBen, 5, 2), Char())
						If Not BoContCode Is Nothing Then
							.BoContCode = CType(VBStrToHPStr(BoContCode.PadRight(2), 2), Char())
						Else
							.BoContCode = CType(VBStrToHPStr(Space(2), 2), Char())
						End If
						.BoContAmt = CType(VarToQDBISignedNum(BoContAmt, 5, 2), Char())
						If Not WorkSched Is Nothing Then
							.WorkSched = CType(VBStrToHPStr(WorkSched.PadRight(4), 4), Char())
						Else
							.WorkSched = CType(VBStrToHPStr(Space(4), 4), Char())
						End If
						If Not AuditId Is Nothing Then
							' AuditId is packed eight wide here but only four wide on the HP path,
							' where it must fit the 4-char HPStruct field.
							.AuditId = CType(VBStrToHPStr(AuditId.PadRight(8), 8), Char())
						Else
							.AuditId = CType(VBStrToHPStr(Space(8), 8), Char())
						End If
						' The audit date and time use unsigned-number encodings here and the COMP
						' helpers on the HP path. AuditTime is treated as an eight-digit integer
						' with no decimals.
						.AuditDate = CType(VBDateToHPUnsignedNum(AuditDate), Char())
						.AuditTime = CType(VarToHPUnsignedNum(AuditTime, 8, 0), Char())
						'
						AsString = sQDBIInt.AsString
					End With
				Catch excpt As Exception
					' A failure inside the nested AsString has already shown its own message box
					' and been rethrown. This handler then shows a second box and wraps that
					' message again.
					MsgBox("Error in public AsString.  Class>PERPAY and structure>PERS.  message>" + excpt.Message.ToString + "<stacktrace>" + excpt.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PERS.  message>" + excpt.Message.ToString + "<stacktrace>" + excpt.StackTrace.ToString)
				End Try
			Else
				'pack the var data into the structure
				'********************
				' Pack data in for HP
				'********************
				Try
					With sHPInt
						' Only the HP layout carries Ssn0, a one-digit unsigned number ahead of
						' the nine-digit Ssn.
						.Ssn0 = CType(VarToHPUnsignedNum(Ssn0, 1, 0), Char())
						.Ssn = CType(VarToHPUnsignedNum(Ssn, 9, 0), Char())
						If Not DiNo Is Nothing Then
							' DiNo stays two characters on this path, matching its SizeConst of 2.
							.DiNo = CType(VBStrToHPStr(DiNo.PadRight(2), 2), Char())
						Else
							.DiNo = CType(VBStrToHPStr(Space(2), 2), Char())
						End If
						If Not SeqNo Is Nothing Then
							.SeqNo = CType(VBStrToHPStr(SeqNo.PadRight(4), 4), Char())
						Else
							.SeqNo = CType(VBStrToHPStr(Space(4), 4), Char())
						End If
						If Not RetAcctCode Is Nothing Then
							.RetAcctCode = CType(VBStrToHPStr(RetAcctCode.PadRight(2), 2), Char())
						Else
							.RetAcctCode = CType(VBStrToHPStr(Space(2), 2), Char())
						End If
						If Not ServMonth Is Nothing Then
							.ServMonth = CType(VBStrToHPStr(ServMonth.PadRight(2), 2), Char())
						Else
							.ServMonth = CType(VBStrToHPStr(Space(2), 2), Char())
						End If
						If Not ServYear Is Nothing Then
							.ServYear = CType(VBStrToHPStr(ServYear.PadRight(2), 2), Char())
						Else
							.ServYear = CType(VBStrToHPStr(Space(2), 2), Char())
						End If
						If Not RetPayCode Is Nothing Then
							.RetPayCode = CType(VBStrToHPStr(RetPayCode.PadRight(2), 2), Char())
						Else
							.RetPayCode = CType(VBStrToHPStr(Space(2), 2), Char())
						End If
						' The 5 and 2 passed here must match the 5 and 2 that FromString passes to
						' COMP3ToVar for the same field.
						.RetBaseSalary = CType(VarToCOMP3(RetBaseSalary, 5, 2), Char())
						.RetGross = CType(VarToCOMP3(RetGross, 5, 2), Char())
						.RetRate = CType(VarToCOMP3(RetRate, 5, 2), Char())
						If Not RetContCode Is Nothing Then
							.RetContCode = CType(VBStrToHPStr(RetContCode.PadRight(2), 2), Char())
						Else
							.RetContCode = CType(VBStrToHPStr(Space(2), 2), Char())
						End If
						.RetContAmt = CType(VarToCOMP3(RetContAmt, 5, 2), Char())
						.SurvBen = CType(VarToCOMP3(SurvBen, 5, 2), Char())
						If Not BoContCode Is Nothing Then
							.BoContCode = CType(VBStrToHPStr(BoContCode.PadRight(2), 2), Char())
						Else
							.BoContCode = CType(VBStrToHPStr(Space(2), 2), Char())
						End If
						.BoContAmt = CType(VarToCOMP3(BoContAmt, 5, 2), Char())
						If Not WorkSched Is Nothing Then
							.WorkSched = CType(VBStrToHPStr(WorkSched.PadRight(4), 4), Char())
						Else
							.WorkSched = CType(VBStrToHPStr(Space(4), 4), Char())
						End If
						If Not AuditId Is Nothing Then
							' The four-character width matches the HPStruct slot, unlike the eight
							' used for QDBI.
							.AuditId = CType(VBStrToHPStr(AuditId.PadRight(4), 4), Char())
						Else
							.AuditId = CType(VBStrToHPStr(Space(4), 4), Char())
						End If
						' VBDateToCOMP and VarToCOMP fill the two four-wide audit slots.
						' FromString decodes them with COMPToVBDate and COMPToVar.
						.AuditDate = CType(VBDateToCOMP(AuditDate), Char())
						.AuditTime = CType(VarToCOMP(AuditTime, 8, 0), Char())
						'
						'return the string
						AsString = sHPInt.AsString
					End With 'end hp structure
				Catch excpt As Exception
					MsgBox("Error in public AsString.  Class>PERPAY and structure>PERS.  message>" + excpt.Message.ToString + "<stacktrace>" + excpt.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PERS.  message>" + excpt.Message.ToString + "<stacktrace>" + excpt.StackTrace.ToString)
				End Try
			End If 'end which platform

		End Function 'end asstring

		'function to take a string and put it into this structure
		Public Function FromString(ByVal str As String, _
		ByVal DataFormatString As String) As PERS
			Try
				'structure to return
				Dim ul As PERS = New PERS(Nothing)
				' The format is chosen by the same rule as in AsString, so a string written by one
				' branch must be read with the same format name.
				Dim FN As String = Trim(UCase(DataFormatString))

				If FN = "QDBI" Then
					'fromstring the string into the structure
					sQDBIInt = sQDBIInt.FromString(str)

					'*********************
					'Unpack data for QDBI 
					'*********************
					ul.Ssn = CInt(HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0))
					' DeflateString narrows the three-character QDBI DiNo to two characters with
					' the "0" fill, reversing the InflateString in AsString.
					ul.DiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
					ul.SeqNo = HPStrToVBStr(New String(sQDBIInt.SeqNo))
					ul.RetAcctCode = HPStrToVBStr(New String(sQDBIInt.RetAcctCode))
					ul.ServMonth = HPStrToVBStr(New String(sQDBIInt.ServMonth))
					ul.ServYear = HPStrToVBStr(New String(sQDBIInt.ServYear))
					ul.RetPayCode = HPStrToVBStr(New String(sQDBIInt.RetPayCode))
					' Each amount is decoded at scale 2, matching the packing side, then converted
					' with CDbl.
					ul.RetBaseSalary = CDbl(QDBISignedNumToVar(New String(sQDBIInt.RetBaseSalary), 2))
					ul.RetGross = CDbl(QDBISignedNumToVar(New String(sQDBIInt.RetGross), 2))
					ul.RetRate = CDbl(QDBISignedNumToVar(New String(sQDBIInt.RetRate), 2))
					ul.RetContCode = HPStrToVBStr(New String(sQDBIInt.RetContCode))
					ul.RetContAmt = CDbl(QDBISignedNumToVar(New String(sQDBIInt.RetContAmt), 2))
					ul.SurvBen = CDbl(QDBISignedNumToVar(New String(sQDBIInt.SurvBen), 2))
					ul.BoContCode = HPStrToVBStr(New String(sQDBIInt.BoContCode))
					ul.BoContAmt = CDbl(QDBISignedNumToVar(New String(sQDBIInt.BoContAmt), 2))
					ul.WorkSched = HPStrToVBStr(New String(sQDBIInt.WorkSched))
					ul.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
					' CDate and CInt throw on values they cannot convert, and the Catch below
					' reports that.
					ul.AuditDate = CDate(HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate)))
					ul.AuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
					'return it
					FromString = ul
				Else
					'fromstring string into the structure
					sHPInt = sHPInt.FromString(str)

					'*********************
					'Unpack data for HP 
					'*********************
					ul.Ssn0 = CInt(HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0))
					' Ssn0, set just above, is filled only on this path. On the QDBI path ul keeps
					' whatever New PERS(Nothing) gave it.
					ul.Ssn = CInt(HPUnsignedNumToVar(New String(sHPInt.Ssn), 0))
					ul.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
					ul.SeqNo = HPStrToVBStr(New String(sHPInt.SeqNo))
					ul.RetAcctCode = HPStrToVBStr(New String(sHPInt.RetAcctCode))
					ul.ServMonth = HPStrToVBStr(New String(sHPInt.ServMonth))
					ul.ServYear = HPStrToVBStr(New String(sHPInt.ServYear))
					ul.RetPayCode = HPStrToVBStr(New String(sHPInt.RetPayCode))
					' COMP3ToVar takes the same 5 and 2 that VarToCOMP3 used when packing.
					ul.RetBaseSalary = CDbl(COMP3ToVar(New String(sHPInt.RetBaseSalary), 5, 2))
					ul.RetGross = CDbl(COMP3ToVar(New String(sHPInt.RetGross), 5, 2))
					ul.RetRate = CDbl(COMP3ToVar(New String(sHPInt.RetRate), 5, 2))
					ul.RetContCode = HPStrToVBStr(New String(sHPInt.RetContCode))
					ul.RetContAmt = CDbl(COMP3ToVar(New String(sHPInt.RetContAmt), 5, 2))
					ul.SurvBen = CDbl(COMP3ToVar(New String(sHPInt.SurvBen), 5, 2))
					ul.BoContCode = HPStrToVBStr(New String(sHPInt.BoContCode))
					ul.BoContAmt = CDbl(COMP3ToVar(New String(sHPInt.BoContAmt), 5, 2))
					ul.WorkSched = HPStrToVBStr(New String(sHPInt.WorkSched))
					ul.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
					' The COMP-encoded audit date and time are decoded, then converted with CDate
					' and CInt, mirroring VBDateToCOMP and VarToCOMP in AsString.
					ul.AuditDate = CDate(COMPToVBDate(New String(sHPInt.AuditDate)))
					ul.AuditTime = CInt(COMPToVar(New String(sHPInt.AuditTime), 0))
					'
					'return it
					FromString = ul
				End If 'end which platform
			Catch excpt As Exception
				' Errors from either branch land in this one handler, which shows them and
				' rethrows them as in AsString.
				MsgBox("Error in Public FromString.  Class>PERPAY and structure>PERS.  message>" + excpt.Message.ToString + "<stacktrace>" + excpt.StackTrace.ToString)
				Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PERS.  message>" + excpt.Message.ToString + "<stacktrace>" + excpt.StackTrace.ToString)
			End Try
		End Function 'end fromstring

		'********
		' Interface
		'********
		'================================================================================ 
		'   The following functions implement the masterfile retriever interface
		'================================================================================

		Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
			' The result comes from this instance's fields, not from obj, which is never read.
			ObjectToString = Me.AsString(DataFormatString)
		End Function 'end objecttostring

		Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			' PERS is a structure, so the caller receives a boxed copy of ul, not this instance.
			StringToObject = Me.FromString(str, DataFormatString)
		End Function 'end stringtoobject

	End Structure 'end pers structure
End Class
