' Converts account user task records between a .NET structure of strings, a date and an integer,
' and fixed-width record strings in one of two layouts, chosen by a format name: "QDBI" selects
' the QDBIStruct layout and any other name selects the HPStruct layout. AsString pads each field,
' converts it with the QSSHPNET helpers into a shared static layout instance, and returns that
' instance's string form. FromString parses a record into the same shared instance and converts
' each field back into a fresh structure. ObjectToString and StringToObject expose both directions
' through IMasterfileRetriever. Failures show a message box and are rethrown as
' ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text


Partial Public Class SYSCTL
	Partial Public Structure D_ACC_USER_MOD
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

		Partial Private Structure QDBIStruct

			''' <summary>
			''' Builds a QDBIStruct from a record string by copying it to unmanaged memory and
			''' reading it back through the marshaller, so characters map to fields purely by
			''' position; Me supplies only the size and the type.
			''' </summary>
			Friend Function FromString(ByVal str As String) As D_ACC_USER_MOD.QDBIStruct
				Try
					' Marshal.SizeOf gives the marshalled size of one record, not a managed size,
					' and this value sets the padding width below.
					Dim size As Integer = Marshal.SizeOf(Me)
					' The string is copied to unmanaged memory as ANSI, one byte per
					' character, and a shorter str is first padded with spaces to one record of
					' the layout's marshalled size.
					Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					' PtrToStructure reads exactly one record's worth of bytes from the start of
					' the buffer, so characters beyond that length in a longer str are ignored.
					Dim retStruct As D_ACC_USER_MOD.QDBIStruct = CType(Marshal.PtrToStructure(strPtr, Me.GetType()), D_ACC_USER_MOD.QDBIStruct)
					' The buffer is released only after PtrToStructure has finished reading it
					' into retStruct.
					Marshal.FreeHGlobal(strPtr)
					Return retStruct
				Catch e As Exception
					' The error is first shown to the user and then rethrown as
					' ApplicationException, whose text carries the original message and stack
					' trace; the original exception is not attached as InnerException.
					MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
				End Try
			End Function


			''' <summary>
			''' Turns each byte into one character with Chr, so the string has as many characters as
			''' the array has bytes; for example {65, 66} becomes "AB".
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					Dim total As Integer = Marshal.SizeOf(sQDBIInt)

					' A null array yields a blank record of spaces, as many as the marshalled size
					' of sQDBIInt, rather than an empty string.
					If byteArray Is Nothing Then
						Return New String(Space(1), total)
					End If
					Dim objStrBuf As New StringBuilder
					For Each b As Byte In byteArray
						objStrBuf.Append(Chr(b))
					Next
					Return objStrBuf.ToString
				Catch e As Exception
					MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' UnicodeEncoding is UTF-16 little-endian and GetBytes writes no byte order mark, so
			''' each character takes two bytes: "AB" becomes {65, 0, 66, 0}.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As New UnicodeEncoding
					Return encoding.GetBytes(str)
				Catch e As Exception
					MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
				End Try
			End Function

		End Structure

	End Structure

	Partial Public Structure D_ACC_USER_TASK
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' Tag, ExtraData and IsDirty are never written to or read from either record layout; they
		''' stay with the managed value only.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean
		''' <summary>
		''' The string fields below map onto layout fields of the same name; Nothing is written as
		''' spaces, and values read back come from HPStrToVBStr.
		''' </summary>
		Public UtiUserId As String
		Public UtiAppId As String
		Public UtiModId As String
		Public UtiTaskId As String
		Public UserId As String
		Public TiAppId As String
		Public TiModId As String
		Public TiTaskId As String
		Public AuditId As String
		''' <summary>
		''' AuditDate and AuditTime are the only non-string fields and are converted as numbers by
		''' QSSHPNET rather than padded as text.
		''' </summary>
		Public AuditDate As Date
		Public AuditTime As Integer
		Public TaskOption As String
		Public EnabledFlag As String
		Public AccessFlag As String
		Public Pic As String

		''' <summary>
		''' dummy is not read; calling this constructor is what allocates Tag and ExtraData, which
		''' stay Nothing in a default instance.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
		End Sub
		<StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Partial Private Structure HPStruct

			''' <summary>
			''' Under CharSet.Ansi each fixed-length Char array marshals as one byte per character,
			''' and because every field is byte-sized, Pack:=2 adds no padding, so the record is
			''' 30+16+16+16+30+16+16+16+4+4+4+60+1+1+18 = 248 bytes in declared order.
			''' </summary>
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> Friend UtiUserId() As Char

			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> Friend UtiAppId() As Char

			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> Friend UtiModId() As Char

			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> Friend UtiTaskId() As Char

			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> Friend UserId() As Char

			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiAppId() As Char

			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiModId() As Char

			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiTaskId() As Char

			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char

			''' <summary>
			''' AuditDate and AuditTime each hold 4 bytes that are filled by the COMP conversions,
			''' not by padded text.
			''' </summary>
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char

			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=60)> Friend TaskOption() As Char

			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend EnabledFlag() As Char

			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend AccessFlag() As Char

			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=18)> Friend Pic() As Char
		End Structure

		''' <summary>
		''' These are shared scratch buffers: AsString fills one before serialising it, and
		''' FromString overwrites it with the parsed record, so every instance and every call in the
		''' process works through the same buffer.
		''' </summary>
		Private Shared sHPInt As HPStruct = New HPStruct
		Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

		''' <summary>
		''' "QDBI" selects the QDBI size here after Trim and UCase. As in AsString
		''' and FromString, "qdbi" or " QDBI" returns the QDBI size.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					Return Marshal.SizeOf(sQDBIInt)
				Catch e As Exception
					MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_ACC_USER_TASK.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_ACC_USER_TASK.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
				End Try
			Else
				Try
					' Any value other than QDBI, including an empty string or an unknown name,
					' returns the HP size, 248 bytes.
					Return Marshal.SizeOf(sHPInt)
				Catch e As Exception
					MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_ACC_USER_TASK.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_ACC_USER_TASK.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
				End Try
			End If
		End Function

		''' <summary>
		''' Fills the chosen shared layout field by field and returns its string form; for example,
		''' UtiAppId "GL" is padded to "GL" followed by 14 spaces to fill its 16-character field
		''' before VBStrToHPStr converts it.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
			Select Case Trim(UCase(DataFormatString))
				Case "QDBI"
					Try

						With sQDBIInt
							' Nothing is written as a field full of spaces, so an unset field and
							' a field set to spaces produce the same record.
							If UtiUserId IsNot Nothing Then
								.UtiUserId = QSSHPNET.VBStrToHPStr(UtiUserId.PadRight(30), 30)
							Else
								.UtiUserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
							End If
							If UtiAppId IsNot Nothing Then
								.UtiAppId = QSSHPNET.VBStrToHPStr(UtiAppId.PadRight(16), 16)
							Else
								.UtiAppId = QSSHPNET.VBStrToHPStr(Space(16), 16)
							End If
							If UtiModId IsNot Nothing Then
								.UtiModId = QSSHPNET.VBStrToHPStr(UtiModId.PadRight(16), 16)
							Else
								.UtiModId = QSSHPNET.VBStrToHPStr(Space(16), 16)
							End If
							If UtiTaskId IsNot Nothing Then
								.UtiTaskId = QSSHPNET.VBStrToHPStr(UtiTaskId.PadRight(16), 16)
							Else
								.UtiTaskId = QSSHPNET.VBStrToHPStr(Space(16), 16)
							End If
							' In the QDBI layout AuditId is written 8 characters wide, whereas the
							' HP branch writes it 4 wide.
							If AuditId IsNot Nothing Then
								.AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
							Else
								.AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
							End If
							' The QDBI layout encodes the date and time with the HP
							' unsigned-number conversions, while the HP branch uses the COMP
							' conversions, so the two layouts encode the same values differently.
							.AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
							' AuditTime is written with 8 digits and 0 decimal places, and the HP
							' branch uses the same width.
							.AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
							If TaskOption IsNot Nothing Then
								.TaskOption = QSSHPNET.VBStrToHPStr(TaskOption.PadRight(60), 60)
							Else
								.TaskOption = QSSHPNET.VBStrToHPStr(Space(60), 60)
							End If
							If EnabledFlag IsNot Nothing Then
								.EnabledFlag = QSSHPNET.VBStrToHPStr(EnabledFlag.PadRight(1), 1)
							Else
								.EnabledFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If AccessFlag IsNot Nothing Then
								.AccessFlag = QSSHPNET.VBStrToHPStr(AccessFlag.PadRight(1), 1)
							Else
								.AccessFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If Pic IsNot Nothing Then
								.Pic = QSSHPNET.VBStrToHPStr(Pic.PadRight(18), 18)
							Else
								.Pic = QSSHPNET.VBStrToHPStr(Space(18), 18)
							End If
						End With
						Return sQDBIInt.AsString
					Catch e As Exception
						MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_ACC_USER_TASK.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
						Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_ACC_USER_TASK.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
					End Try
				' Any format name other than QDBI takes this branch and writes all fifteen fields
				' of the 248-byte HP layout.
				Case Else
					Try

						With sHPInt
							If UtiUserId IsNot Nothing Then
								.UtiUserId = QSSHPNET.VBStrToHPStr(UtiUserId.PadRight(30), 30)
							Else
								.UtiUserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
							End If
							If UtiAppId IsNot Nothing Then
								.UtiAppId = QSSHPNET.VBStrToHPStr(UtiAppId.PadRight(16), 16)
							Else
								.UtiAppId = QSSHPNET.VBStrToHPStr(Space(16), 16)
							End If
							If UtiModId IsNot Nothing Then
								.UtiModId = QSSHPNET.VBStrToHPStr(UtiModId.PadRight(16), 16)
							Else
								.UtiModId = QSSHPNET.VBStrToHPStr(Space(16), 16)
							End If
							If UtiTaskId IsNot Nothing Then
								.UtiTaskId = QSSHPNET.VBStrToHPStr(UtiTaskId.PadRight(16), 16)
							Else
								.UtiTaskId = QSSHPNET.VBStrToHPStr(Space(16), 16)
							End If
							If UserId IsNot Nothing Then
								.UserId = QSSHPNET.VBStrToHPStr(UserId.PadRight(30), 30)
							Else
								.UserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
							End If
							If TiAppId IsNot Nothing Then
								.TiAppId = QSSHPNET.VBStrToHPStr(TiAppId.PadRight(16), 16)
							Else
								.TiAppId = QSSHPNET.VBStrToHPStr(Space(16), 16)
							End If
							If TiModId IsNot Nothing Then
								.TiModId = QSSHPNET.VBStrToHPStr(TiModId.PadRight(16), 16)
							Else
								.TiModId = QSSHPNET.VBStrToHPStr(Space(16), 16)
							End If
							If TiTaskId IsNot Nothing Then
								.TiTaskId = QSSHPNET.VBStrToHPStr(TiTaskId.PadRight(16), 16)
							Else
								.TiTaskId = QSSHPNET.VBStrToHPStr(Space(16), 16)
							End If
							If AuditId IsNot Nothing Then
								.AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
							Else
								.AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
							End If
							' Date and time go through the COMP conversions, matching COMPToVBDate
							' and COMPToVar in FromString.
							.AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
							.AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
							If TaskOption IsNot Nothing Then
								.TaskOption = QSSHPNET.VBStrToHPStr(TaskOption.PadRight(60), 60)
							Else
								.TaskOption = QSSHPNET.VBStrToHPStr(Space(60), 60)
							End If
							If EnabledFlag IsNot Nothing Then
								.EnabledFlag = QSSHPNET.VBStrToHPStr(EnabledFlag.PadRight(1), 1)
							Else
								.EnabledFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If AccessFlag IsNot Nothing Then
								.AccessFlag = QSSHPNET.VBStrToHPStr(AccessFlag.PadRight(1), 1)
							Else
								.AccessFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If Pic IsNot Nothing Then
								.Pic = QSSHPNET.VBStrToHPStr(Pic.PadRight(18), 18)
							Else
								.Pic = QSSHPNET.VBStrToHPStr(Space(18), 18)
							End If
						End With
						Return sHPInt.AsString
					Catch e As Exception
						MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_ACC_USER_TASK.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
						Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_ACC_USER_TASK.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
					End Try
			End Select
		End Function

		''' <summary>
		''' Reads only the shared layout and never this instance's fields, and returns a new
		''' structure made with the dummy constructor, so Tag and ExtraData are allocated but empty.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ACC_USER_TASK
			Try
				Dim retval As D_ACC_USER_TASK = New D_ACC_USER_TASK(vbNullString)

				Select Case Trim(UCase(DataFormatString))
					Case "QDBI"
						' The parsed record replaces the shared instance, so it is also the
						' starting content for the next AsString call in this format.
						sQDBIInt = sQDBIInt.FromString(str)

						retval.UtiUserId = QSSHPNET.HPStrToVBStr(sQDBIInt.UtiUserId)
						retval.UtiAppId = QSSHPNET.HPStrToVBStr(sQDBIInt.UtiAppId)
						retval.UtiModId = QSSHPNET.HPStrToVBStr(sQDBIInt.UtiModId)
						retval.UtiTaskId = QSSHPNET.HPStrToVBStr(sQDBIInt.UtiTaskId)
						retval.UserId = QSSHPNET.HPStrToVBStr(sQDBIInt.UtiUserId)
						retval.TiAppId = QSSHPNET.HPStrToVBStr(sQDBIInt.UtiAppId)
						retval.TiModId = QSSHPNET.HPStrToVBStr(sQDBIInt.UtiModId)
						retval.TiTaskId = QSSHPNET.HPStrToVBStr(sQDBIInt.UtiTaskId)
						retval.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
						retval.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
						' AuditTime is read with 0 decimal places and narrowed to Int32 by CType;
						' values written with 8 digits reach at most 99999999, which fits.
						retval.AuditTime = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0), Int32)
						retval.TaskOption = QSSHPNET.HPStrToVBStr(sQDBIInt.TaskOption)
						retval.EnabledFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.EnabledFlag)
						retval.AccessFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.AccessFlag)
						retval.Pic = QSSHPNET.HPStrToVBStr(sQDBIInt.Pic)
					Case Else
						' Every format name that is not QDBI parses with the HP layout, so a
						' mistyped name reads the record as HP with no error.
						sHPInt = sHPInt.FromString(str)

						retval.UtiUserId = QSSHPNET.HPStrToVBStr(sHPInt.UtiUserId)
						retval.UtiAppId = QSSHPNET.HPStrToVBStr(sHPInt.UtiAppId)
						retval.UtiModId = QSSHPNET.HPStrToVBStr(sHPInt.UtiModId)
						retval.UtiTaskId = QSSHPNET.HPStrToVBStr(sHPInt.UtiTaskId)
						retval.UserId = QSSHPNET.HPStrToVBStr(sHPInt.UserId)
						retval.TiAppId = QSSHPNET.HPStrToVBStr(sHPInt.TiAppId)
						retval.TiModId = QSSHPNET.HPStrToVBStr(sHPInt.TiModId)
						retval.TiTaskId = QSSHPNET.HPStrToVBStr(sHPInt.TiTaskId)
						retval.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
						retval.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
						retval.AuditTime = CType(QSSHPNET.COMPToVar(sHPInt.AuditTime, 0), Int32)
						retval.TaskOption = QSSHPNET.HPStrToVBStr(sHPInt.TaskOption)
						retval.EnabledFlag = QSSHPNET.HPStrToVBStr(sHPInt.EnabledFlag)
						retval.AccessFlag = QSSHPNET.HPStrToVBStr(sHPInt.AccessFlag)
						retval.Pic = QSSHPNET.HPStrToVBStr(sHPInt.Pic)
				End Select
				Return CType(retval, SYSCTL.D_ACC_USER_TASK)
			Catch e As Exception
				MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_ACC_USER_TASK.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
				Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_ACC_USER_TASK.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' Serialises this instance; obj is not read, so the call must be made on the value to be
		''' written.
		''' </summary>
		Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
			Return AsString(DataFormatString)
		End Function

		''' <summary>
		''' FromString does not depend on this instance's fields, so any instance, including a
		''' default one, can parse; the resulting structure is boxed into the interface.
		''' </summary>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
			Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
		End Function

	End Structure

End Class
