' Converts a session header record between its public .NET fields and a fixed-width text image in
' one of two layouts: the default HP layout in the nested HPStruct, or a QDBI layout held in
' QDBIStruct. AsString encodes each field into one of two shared layout buffers and returns that
' buffer's text. FromString fills the same shared buffer from text and decodes it into a new
' D_SESS_HEADER. Both buffers are Shared, so every instance and every call writes to the same two
' objects, and a buffer holds whatever the last call left in it. The format string, trimmed and
' upper-cased, picks the layout: "QDBI" selects QDBIStruct and any other value selects HP. Only HP
' carries CtlParmsRfu, only QDBI carries LastActivityDate and LastActivityTime, and some field
' widths differ between the two.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices


' Masterfile=SESS,DBI-QDBI-CTL.SESS.DD1
Partial Public Class SYSCTL
	'******************************************************************************
	'** HOWTO: Edit this program to modify the mpe header
	'** Change the TypeCode in the header template<br/>
	'** Change the TypeName in the header template<br/>
	'** Change the namespace for the source table class<br/>
	'** Change the source class name to be the element the table is based on<br/>
	'** Change the source DD1 file 
	'******************************************************************************

	'*****************************************************************************
	'**<summary>	  
	'*** Simple structure for MPE file
	'**</summary>
	'*****************************************************************************
	Public Partial Structure D_SESS_HEADER
		Implements IMasterfileRetriever
#Region " Section 1 - Standard Class/Structure Variables "
		''' <summary>
		''' Tag and ExtraData are set only by the dummy-argument constructor, so a value made with
		''' the default constructor, such as an array element, has both as Nothing. Neither is
		''' written by AsString or read by FromString.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		''' <summary>
		''' Nothing here sets or reads this flag, and the value returned by FromString starts with
		''' IsDirty False.
		''' </summary>
		Public IsDirty As Boolean
		Private Partial Structure HPStruct
			''' <summary>
			''' The SizeConst widths, taken in declaration order, fix the HP record:
			''' 18+16+6+30+4+4+4+4+8+8+4+4+20+4+16+60 = 210 chars. Reordering or resizing a field
			''' moves every later offset and changes what GetSize reports.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend Id() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Ip() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SessPin() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UserId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LogonDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LogonTime() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ExpireDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ExpireTime() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SessKey1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SessKey2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StartSentinal() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EndSentinal() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend MiscFlag20() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend ServerUserId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend CtlParmsRfu() As Char

			''' <summary>
			''' Marshals this structure into unmanaged memory and copies Marshal.SizeOf bytes back
			''' into a managed array. ByteArrayToString then turns those bytes into text, so the
			''' result follows the declared field order and widths.
			''' </summary>
			Friend Function AsString() As String
				Dim functionReturnValue As String
				Try
					Dim objSize As Integer = Marshal.SizeOf(Me)
					Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
					' The block is released in the Finally, so it is not leaked when
					' StructureToPtr or Copy throws.
					Dim objPtr As IntPtr = Marshal.AllocHGlobal(objSize)
					Try
						Marshal.StructureToPtr(Me, objPtr, True)
						Marshal.Copy(objPtr, byteArray, 0, objSize)
					Finally
						Marshal.FreeHGlobal(objPtr)
					End Try
					functionReturnValue = ByteArrayToString(byteArray)

				Catch ex As Exception
					' Each method here handles errors this way: it shows a message box, then
					' rethrows an ApplicationException whose text carries the message and stack
					' trace. Callers therefore see ApplicationException rather than the original
					' exception type.
					MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

				End Try
				Return functionReturnValue
			End Function
		End Structure

		''' <summary>
		''' This is the shared HP-layout buffer, reused by AsString, FromString and GetSize on every
		''' instance.
		''' </summary>
		Private Shared sHPInt As New HPStruct

		Private Shared sQDBIInt As New QDBIStruct
		''' <summary>
		''' Visual Basic structures cannot declare a parameterless instance constructor, so this
		''' overload exists to initialize Tag and ExtraData. The dummy argument is not read, and
		''' FromString passes Nothing.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
		End Sub

#End Region
#Region " Section 2 - Public Fields "
		''' <summary>
		''' These fields hold the decoded values. Strings pass through HPStrToVBStr on the way in,
		''' while dates and times are kept as Date and Integer and are encoded only when AsString
		''' runs.
		''' </summary>
		Public Id As String
		Public Ip As String
		Public SessPin As String
		Public UserId As String
		Public LogonDate As Date
		Public LogonTime As Integer
		Public ExpireDate As Date
		Public ExpireTime As Integer
		Public SessKey1 As String
		Public SessKey2 As String
		Public StartSentinal As String
		Public EndSentinal As String
		Public MiscFlag20 As String
		Public AuditId As String
		Public ServerUserId As String
		''' <summary>
		''' CtlParmsRfu exists only in the HP layout, so a value read with the QDBI format leaves it
		''' Nothing.
		''' </summary>
		Public CtlParmsRfu As String
		''' <summary>
		''' LastActivityDate and LastActivityTime exist only in the QDBI layout, so an HP round trip
		''' leaves them at their default values.
		''' </summary>
		Public LastActivityDate As Date
		Public LastActivityTime As Integer
#End Region
#Region " Section 3 - Shared Methods "
		''' <summary>
		''' Returns size of structure
		''' </summary>
		''' <param name="DataFormatString">Desired format for the string</param>
		''' <returns></returns>
		''' <remarks>
		''' Use for both Common and Raw outputs
		''' </remarks>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

			' This comparison trims and upper-cases first, as AsString and FromString do, so
			' "qdbi" or " QDBI" also matches. Any other value returns the HP size.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					' SizeOf measures the layout of the structure type, so the result does not
					' depend on what the shared buffer currently holds.
					Return Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

				End Try
			Else
				Try
					Return Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

				End Try
			End If
		End Function
		''' <summary>
		''' Serializes data to the specified string format
		''' </summary>
		''' <param name="DataFormatString">Desired Format for the string</param>
		''' <returns></returns>
		''' <remarks>
		''' Raw Format uses HP data types
		''' </remarks>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString


			' Trimming and upper-casing first means " qdbi " selects the QDBI branch. Any other
			' text, including a misspelling, silently falls through to HP.
			Dim sFormat As String = Trim(UCase(DataFormatString))
			If sFormat = "QDBI" Then
				Try
					With sQDBIInt
						If Id IsNot Nothing Then
							.Id = VBStrToHPStr(Id.PadRight(1), 18)
						Else
							.Id = VBStrToHPStr(Space(1), 18)
						End If
						' A Nothing string is written as spaces of the field width. Otherwise
						' PadRight adds trailing spaces up to the width but never shortens, so a
						' longer value reaches VBStrToHPStr at its full length. Example: SessPin
						' "12" becomes "12" followed by four spaces.
						If Ip IsNot Nothing Then
							.Ip = VBStrToHPStr(Ip.PadRight(16), 16)
						Else
							.Ip = VBStrToHPStr(Space(16), 16)
						End If
						If SessPin IsNot Nothing Then
							.SessPin = VBStrToHPStr(SessPin.PadRight(6), 6)
						Else
							.SessPin = VBStrToHPStr(Space(6), 6)
						End If
						If UserId IsNot Nothing Then
							.UserId = VBStrToHPStr(UserId.PadRight(30), 30)
						Else
							.UserId = VBStrToHPStr(Space(30), 30)
						End If
						' In QDBI, dates go through VBDateToHPUnsignedNum and times through
						' VarToHPUnsignedNum, whereas the HP branch uses the COMP converters.
						' FromString must use the matching decoder for each layout, or the values
						' will not round-trip.
						.LogonDate = VBDateToHPUnsignedNum(LogonDate)
						.LogonTime = VarToHPUnsignedNum(LogonTime, 8, 0)
						.ExpireDate = VBDateToHPUnsignedNum(ExpireDate)
						.ExpireTime = VarToHPUnsignedNum(ExpireTime, 8, 0)
						If SessKey1 IsNot Nothing Then
							.SessKey1 = VBStrToHPStr(SessKey1.PadRight(8), 8)
						Else
							.SessKey1 = VBStrToHPStr(Space(8), 8)
						End If
						If SessKey2 IsNot Nothing Then
							.SessKey2 = VBStrToHPStr(SessKey2.PadRight(8), 8)
						Else
							.SessKey2 = VBStrToHPStr(Space(8), 8)
						End If
						If StartSentinal IsNot Nothing Then
							.StartSentinal = VBStrToHPStr(StartSentinal.PadRight(4), 4)
						Else
							.StartSentinal = VBStrToHPStr(Space(4), 4)
						End If
						If EndSentinal IsNot Nothing Then
							.EndSentinal = VBStrToHPStr(EndSentinal.PadRight(4), 4)
						Else
							.EndSentinal = VBStrToHPStr(Space(4), 4)
						End If
						If MiscFlag20 IsNot Nothing Then
							.MiscFlag20 = VBStrToHPStr(MiscFlag20.PadRight(20), 20)
						Else
							.MiscFlag20 = VBStrToHPStr(Space(20), 20)
						End If
						' QDBI widths differ from HP here: AuditId is 8 and ServerUserId is 32,
						' against 4 and 16 in the HP branch.
						If AuditId IsNot Nothing Then
							.AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
						Else
							.AuditId = VBStrToHPStr(Space(8), 8)
						End If
						If ServerUserId IsNot Nothing Then
							.ServerUserId = VBStrToHPStr(ServerUserId.PadRight(32), 32)
						Else
							.ServerUserId = VBStrToHPStr(Space(32), 32)
						End If
						.LastActivityDate = VBDateToHPUnsignedNum(LastActivityDate)
						.LastActivityTime = VarToHPUnsignedNum(LastActivityTime, 8, 0)
						' Returns the text of the shared buffer, which keeps these values until
						' the next AsString or FromString call on any instance.
						Return sQDBIInt.AsString
					End With
				Catch ex As Exception
					MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

				End Try
			Else
				Try
					' All sixteen HPStruct fields are assigned below, so nothing left in the
					' shared buffer by an earlier call reaches the output.
					With sHPInt
						If Id IsNot Nothing Then
							.Id = VBStrToHPStr(Id.PadRight(18), 18)
						Else
							.Id = VBStrToHPStr(Space(18), 18)
						End If
						If Ip IsNot Nothing Then
							.Ip = VBStrToHPStr(Ip.PadRight(16), 16)
						Else
							.Ip = VBStrToHPStr(Space(16), 16)
						End If
						If SessPin IsNot Nothing Then
							.SessPin = VBStrToHPStr(SessPin.PadRight(6), 6)
						Else
							.SessPin = VBStrToHPStr(Space(6), 6)
						End If
						If UserId IsNot Nothing Then
							.UserId = VBStrToHPStr(UserId.PadRight(30), 30)
						Else
							.UserId = VBStrToHPStr(Space(30), 30)
						End If
						' HP stores dates and times through VBDateToCOMP and VarToCOMP, and
						' FromString reverses them with COMPToVBDate and COMPToVar.
						.LogonDate = VBDateToCOMP(LogonDate)
						.LogonTime = VarToCOMP(LogonTime, 8, 0)
						.ExpireDate = VBDateToCOMP(ExpireDate)
						.ExpireTime = VarToCOMP(ExpireTime, 8, 0)
						If SessKey1 IsNot Nothing Then
							.SessKey1 = VBStrToHPStr(SessKey1.PadRight(8), 8)
						Else
							.SessKey1 = VBStrToHPStr(Space(8), 8)
						End If
						If SessKey2 IsNot Nothing Then
							.SessKey2 = VBStrToHPStr(SessKey2.PadRight(8), 8)
						Else
							.SessKey2 = VBStrToHPStr(Space(8), 8)
						End If
						If StartSentinal IsNot Nothing Then
							.StartSentinal = VBStrToHPStr(StartSentinal.PadRight(4), 4)
						Else
							.StartSentinal = VBStrToHPStr(Space(4), 4)
						End If
						If EndSentinal IsNot Nothing Then
							.EndSentinal = VBStrToHPStr(EndSentinal.PadRight(4), 4)
						Else
							.EndSentinal = VBStrToHPStr(Space(4), 4)
						End If
						If MiscFlag20 IsNot Nothing Then
							.MiscFlag20 = VBStrToHPStr(MiscFlag20.PadRight(20), 20)
						Else
							.MiscFlag20 = VBStrToHPStr(Space(20), 20)
						End If
						If AuditId IsNot Nothing Then
							.AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
						Else
							.AuditId = VBStrToHPStr(Space(4), 4)
						End If
						If ServerUserId IsNot Nothing Then
							.ServerUserId = VBStrToHPStr(ServerUserId.PadRight(16), 16)
						Else
							.ServerUserId = VBStrToHPStr(Space(16), 16)
						End If
						If CtlParmsRfu IsNot Nothing Then
							.CtlParmsRfu = VBStrToHPStr(CtlParmsRfu.PadRight(60), 60)
						Else
							.CtlParmsRfu = VBStrToHPStr(Space(60), 60)
						End If
						Return sHPInt.AsString
					End With
				Catch ex As Exception
					MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

				End Try
			End If
		End Function
		''' <summary>
		''' Populates class from string
		''' </summary>
		''' <param name="str">String containing data</param>
		''' <param name="DataFormatString">Format<br/>
		'''	 Format used to generate string
		''' </param>
		''' <returns></returns>
		''' <remarks>
		''' This method is available to create a class containing the contents of the string
		''' </remarks>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_SESS_HEADER

			' Builds and returns a new value; the instance it is called on is neither read nor
			' changed. As a side effect, the shared layout buffer for the chosen format is
			' overwritten with the parsed record.
			Try
				Dim t As New D_SESS_HEADER(Nothing)
				Dim sFormat As String = Trim(UCase(DataFormatString))
				If sFormat = "QDBI" Then
					' The parsed QDBI layout replaces the shared buffer, and each field is then
					' decoded from that buffer.
					sQDBIInt = sQDBIInt.FromString(str)
					' CStr turns each fixed-width char array into a string before it is handed to
					' the string, date or number decoder.
					t.Id = HPStrToVBStr(CStr(sQDBIInt.Id))
					t.Ip = HPStrToVBStr(CStr(sQDBIInt.Ip))
					t.SessPin = HPStrToVBStr(CStr(sQDBIInt.SessPin))
					t.UserId = HPStrToVBStr(CStr(sQDBIInt.UserId))
					t.LogonDate = HPUnsignedNumToVBDate(CStr(sQDBIInt.LogonDate))
					t.LogonTime = HPUnsignedNumToVar(CStr(sQDBIInt.LogonTime), 0)
					t.ExpireDate = HPUnsignedNumToVBDate(CStr(sQDBIInt.ExpireDate))
					t.ExpireTime = HPUnsignedNumToVar(CStr(sQDBIInt.ExpireTime), 0)
					t.SessKey1 = HPStrToVBStr(CStr(sQDBIInt.SessKey1))
					t.SessKey2 = HPStrToVBStr(CStr(sQDBIInt.SessKey2))
					t.StartSentinal = HPStrToVBStr(CStr(sQDBIInt.StartSentinal))
					t.EndSentinal = HPStrToVBStr(CStr(sQDBIInt.EndSentinal))
					t.MiscFlag20 = HPStrToVBStr(CStr(sQDBIInt.MiscFlag20))
					t.AuditId = HPStrToVBStr(CStr(sQDBIInt.AuditId))
					t.ServerUserId = HPStrToVBStr(CStr(sQDBIInt.ServerUserId))
					t.LastActivityDate = HPUnsignedNumToVBDate(CStr(sQDBIInt.LastActivityDate))
					t.LastActivityTime = HPUnsignedNumToVar(CStr(sQDBIInt.LastActivityTime), 0)
				Else
					' The HP branch decodes dates and times with the COMP converters and fills
					' CtlParmsRfu. LastActivityDate and LastActivityTime keep their defaults here.
					sHPInt = sHPInt.FromString(str)
					t.Id = HPStrToVBStr(CStr(sHPInt.Id))
					t.Ip = HPStrToVBStr(CStr(sHPInt.Ip))
					t.SessPin = HPStrToVBStr(CStr(sHPInt.SessPin))
					t.UserId = HPStrToVBStr(CStr(sHPInt.UserId))
					t.LogonDate = COMPToVBDate(CStr(sHPInt.LogonDate))
					t.LogonTime = COMPToVar(CStr(sHPInt.LogonTime), 0)
					t.ExpireDate = COMPToVBDate(CStr(sHPInt.ExpireDate))
					t.ExpireTime = COMPToVar(CStr(sHPInt.ExpireTime), 0)
					t.SessKey1 = HPStrToVBStr(CStr(sHPInt.SessKey1))
					t.SessKey2 = HPStrToVBStr(CStr(sHPInt.SessKey2))
					t.StartSentinal = HPStrToVBStr(CStr(sHPInt.StartSentinal))
					t.EndSentinal = HPStrToVBStr(CStr(sHPInt.EndSentinal))
					t.MiscFlag20 = HPStrToVBStr(CStr(sHPInt.MiscFlag20))
					t.AuditId = HPStrToVBStr(CStr(sHPInt.AuditId))
					t.ServerUserId = HPStrToVBStr(CStr(sHPInt.ServerUserId))
					t.CtlParmsRfu = HPStrToVBStr(CStr(sHPInt.CtlParmsRfu))
				End If
				' The structure is returned by value, so the caller receives its own copy,
				' independent of the shared buffer.
				Return t
			Catch ex As Exception
				MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

			End Try
		End Function

#End Region
#Region " Section 4 - Interfaces "
		''' <summary>
		''' Delegates to AsString on this value, with the same layout selection by format string.
		''' </summary>
		Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
			Return AsString(DataFormatString)
		End Function
		''' <summary>
		''' Returns the decoded structure boxed as IMasterfileRetriever, leaving the value it was
		''' called on unchanged.
		''' </summary>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			Return FromString(str, DataFormatString)
		End Function

#End Region
	End Structure

End Class
