' Defines fixed-width text records for task access and user-module access, each in two layouts, HP
' and QDBI. Each nested layout structure turns itself into a string with one byte per character by
' marshalling to unmanaged memory and copying the bytes back. It rebuilds itself from such a
' string by copying the text to unmanaged ANSI memory and marshalling that into a new structure.
' D_ACC_USER_MOD holds a record's values as public fields and keeps one shared instance of each
' layout, whose marshalled size GetSize reports. Every failure is shown in a message box and then
' rethrown as an ApplicationException that carries the message and stack trace text.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Data.SqlClient

Partial Public Class SYSCTL
#Region " Structures "

#Region " D_ACC_TASK "
	Partial Public Structure D_ACC_TASK
		Implements IMasterfileRetriever

#Region " Structures "

#Region " HPStruct "
		''' <summary>
		''' Fields marshal in declaration order, and each char array takes exactly SizeConst
		''' one-byte characters, so the record is 248 bytes: 156 key characters
		''' (30+16+16+16+30+16+16+16), three 4-character audit fields, a 60-character option, two
		''' 1-character flags and 18 trailing characters. Resizing or reordering a field moves every
		''' later field in the text form.
		''' </summary>
		Private Structure HPStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend CtiClassId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend CtiAppId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend CtiModId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend CtiTaskId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend ClassId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiAppId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiModId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiTaskId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend TaskOption() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EnabledFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AccessFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend Pic() As Char

			''' <summary>
			''' Builds the text from the marshalled layout rather than from the managed arrays, so
			''' each field lands at its fixed offset and the result is always as long as the
			''' marshalled size.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim MySize As Integer = Marshal.SizeOf(Me)
					Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
					Dim native As IntPtr = Marshal.AllocHGlobal(MySize)
					Try
						Marshal.StructureToPtr(Me, native, True)
						Marshal.Copy(native, byteArray, 0, MySize)
					Finally
						' Runs even when StructureToPtr or Copy throws, so the unmanaged block is
						' not leaked on that path.
						Marshal.FreeHGlobal(native)
					End Try
					Return ByteArrayToString(byteArray)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			''' <summary>
			''' Returns a new structure; Me supplies only the size and the type and is not changed,
			''' so callers must use the return value.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim MySize As Integer = Marshal.SizeOf(Me)
					' The ANSI copy gives one byte per character. PtrToStructure reads MySize
					' bytes from it, so a shorter str is first padded with spaces to that many
					' characters.
					Dim native As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MySize)))
					' Text longer than the record is accepted, and only its first MySize bytes are
					' read; the rest is ignored.
					Dim retVal As HPStruct = CType(Marshal.PtrToStructure(native, Me.GetType()), HPStruct)
					Marshal.FreeHGlobal(native)
					Return retVal
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			''' <summary>
			''' Chr maps each byte through the system ANSI code page, giving one character per byte,
			''' so a 248-byte record becomes a 248-character string.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim structSize As Integer = Marshal.SizeOf(sHPInt)
					' A missing array yields a string of spaces as long as the shared sHPInt
					' instance's marshalled size.
					If byteArray Is Nothing Then
						Return New String(CChar(Space(1)), structSize)
					End If
					Dim sb As New StringBuilder
					For Each val As Byte In byteArray
						sb.Append(Chr(val))
					Next
					Return sb.ToString()
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			''' <summary>
			''' UnicodeEncoding writes two UTF-16 bytes per character, so this output is not the
			''' one-byte form that ByteArrayToString reads.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim enc As New UnicodeEncoding()
					Return enc.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

		End Structure
#End Region	' HPStruct

#Region " QDBIStruct "
		''' <summary>
		''' Holds the same trailing fields as the HP layout, but has none of the four Cti key
		''' arrays, and its audit fields are twice as wide. That gives 30+16+16+16+8+8+8+60+1+1+18 =
		''' 182 bytes.
		''' </summary>
		Private Structure QDBIStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend ClassId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiAppId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiModId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiTaskId() As Char
			''' <summary>
			''' The audit fields are 8 characters here against 4 in the HP layout, so the same value
			''' sits at different offsets and widths in the two formats.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend TaskOption() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EnabledFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AccessFlag() As Char
			''' <summary>
			''' Takes the 18 trailing characters that the HP layout calls Pic, keeping the tail of
			''' both records the same width.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend Filler() As Char

			''' <summary>
			''' Same steps as the HP AsString; the result here is 182 characters long.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim MySize As Integer = Marshal.SizeOf(Me)
					Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
					Dim native As IntPtr = Marshal.AllocHGlobal(MySize)
					Try
						Marshal.StructureToPtr(Me, native, True)
						Marshal.Copy(native, byteArray, 0, MySize)
					Finally
						Marshal.FreeHGlobal(native)
					End Try
					Return ByteArrayToString(byteArray)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			''' <summary>
			''' As in the HP version, Me is used only for its size and type, and the parsed record
			''' comes back as the return value.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim MySize As Integer = Marshal.SizeOf(Me)
					' As in the HP version, a shorter str is first padded with spaces to the full
					' record length read by PtrToStructure.
					Dim native As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MySize)))
					Dim retVal As QDBIStruct = CType(Marshal.PtrToStructure(native, Me.GetType()), QDBIStruct)
					Marshal.FreeHGlobal(native)
					Return retVal
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			''' <summary>
			''' A missing array yields spaces as long as sQDBIInt's marshalled size, 182.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim structSize As Integer = Marshal.SizeOf(sQDBIInt)
					If byteArray Is Nothing Then
						Return New String(CChar(Space(1)), structSize)
					End If
					Dim sb As New StringBuilder
					For Each val As Byte In byteArray
						sb.Append(Chr(val))
					Next
					Return sb.ToString()
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim enc As New UnicodeEncoding()
					Return enc.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

		End Structure
#End Region	' QDBIStruct

#End Region	' Structures

	End Structure

#End Region	' D_ACC_TASK

#Region " D_ACC_USER_MOD "
	Partial Public Structure D_ACC_USER_MOD
		Implements IMasterfileRetriever

#Region " Properties "

		''' <summary>
		''' Tag and ExtraData are allocated only by the String constructor; a default instance
		''' leaves both Nothing.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)

		Public IsDirty As Boolean
		Public UmiUserId As String
		Public UmiAppId As String
		Public UmiModId As String
		Public UserId As String
		Public MiAppId As String
		Public MiModId As String
		Public AuditId As String
		''' <summary>
		''' The date and time are held here as DateTime and Integer, while both layouts hold them as
		''' fixed character arrays.
		''' </summary>
		Public AuditDate As DateTime
		Public AuditTime As Integer
		Public ModOption As String
		Public EnabledFlag As String
		Public AccessFlag As String
		Public Pic As String
		Public Filler As String

#End Region	' Properties

#Region " Structures "

		''' <summary>
		''' GetSize uses these instances only through Marshal.SizeOf, which depends on the layout of
		''' the type and not on the field contents, so their values never matter here.
		''' </summary>
		Private Shared sHPInt As New HPStruct

		Private Shared sQDBIInt As New QDBIStruct

#End Region	' Structures

#Region " Constructors "

		''' <summary>
		''' The parameter's value is ignored. Calling this constructor is what allocates Tag and
		''' ExtraData, because Visual Basic structures cannot declare a parameterless constructor.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
		End Sub

#End Region	' Constructors

#Region " Methods "

		''' <summary>
		''' Only a name that reads "QDBI" once trimmed and upper-cased selects the QDBI size. Any
		''' other value, including Nothing or an empty string, returns the HP size.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			' For example, " qdbi " becomes "QDBI" after UCase and Trim, so it takes this branch
			' and returns 182.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					Return Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			Else
				Try
					' Names such as "HP" or "MPE", or an empty string, fall through to here and
					' return 248.
					Return Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End If
		End Function

#End Region	' Methods

	End Structure

#End Region	' D_ACC_USER_MOD

#End Region	' Structures

End Class
