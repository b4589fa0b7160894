#Region "Imports"

Option Strict Off

Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

#End Region

Partial Public Class GLDSYS


#Region "public interface for AR_RECEIVED structure"
	Partial Public Structure AR_RECEIVED
		Implements IMasterfileRetriever

#Region "HP Version"
		''' <summary>
		''' HP record layout. Ansi char arrays marshal as one byte per element, and Pack 1 adds
		''' no padding, so the record size is the plain sum of the widths: 166 bytes. Field
		''' order is the byte order on disk, so moving or resizing a field shifts every later
		''' offset.
		''' </summary>
		<StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)>
		Private Structure HPStruct
			''' <summary>
			''' RefDist Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist() As Char
			''' <summary>
			''' RefYear Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYear() As Char
			''' <summary>
			''' No Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
			''' <summary>
			''' DiNo Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
			''' <summary>
			''' YrNo Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
			''' <summary>
			''' DateStamp Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStamp() As Char
			''' <summary>
			''' DateEnt Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateEnt() As Char
			''' <summary>
			''' Desc Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
			''' <summary>
			''' Acctclass Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass() As Char
			''' <summary>
			''' Amount Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount() As Char
			''' <summary>
			''' GlOb Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlOb() As Char
			''' <summary>
			''' ReconAmount Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ReconAmount() As Char
			''' <summary>
			''' ReconOb Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ReconOb() As Char
			''' <summary>
			''' Kind Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Kind() As Char
			''' <summary>
			''' PostType Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PostType() As Char
			''' <summary>
			''' UseXrGlObFlag Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UseXrGlObFlag() As Char
			''' <summary>
			''' DebitObjtFlag Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DebitObjtFlag() As Char
			''' <summary>
			''' DebitObjt Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DebitObjt() As Char
			''' <summary>
			''' Filler Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Filler() As Char
			''' <summary>
			''' Deposit Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Deposit() As Char
			''' <summary>
			''' AuditDate Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
			''' <summary>
			''' AuditId Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
			''' <summary>
			''' AuditTime Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
			''' <summary>
			''' convert the fields in the structure to a string
			''' </summary>
			''' <returns>string of the values in the structure</returns>
			Friend Function AsString() As String
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim data(Marshal.SizeOf(Me) - 1) As Byte
					Dim i As System.IntPtr
					i = Marshal.AllocHGlobal(size)
					Try
						Marshal.StructureToPtr(Me, i, True)
						Marshal.Copy(i, data, 0, size)
					Finally
						Marshal.FreeHGlobal(i)
					End Try
					Return ByteArrayToString(data)
				Catch e As System.Exception
					' The message box blocks until the user closes it, and then the error is
					' rethrown. The new exception carries only the message and stack text, and
					' the original is not attached as InnerException.
					Call MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim i As System.IntPtr
					' A shorter string is padded with spaces to one full record, 166 characters
					' for this layout, because PtrToStructure reads that many bytes from an ANSI
					' copy that is only the string length plus a terminator. Characters outside the
					' ANSI code page do not survive the conversion.
					If str IsNot Nothing AndAlso str.Length < size Then str = str.PadRight(size)
					i = Marshal.StringToHGlobalAnsi(str)
					' This returns a new value and leaves Me unchanged, so callers must keep
					' the result.
					Dim MyStruct1 As HPStruct = CType(Marshal.PtrToStructure(i, Me.GetType), HPStruct)
					Marshal.FreeHGlobal(i)
					Return MyStruct1
				Catch e As System.Exception
					Call MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim size As Integer = Marshal.SizeOf(sHPInt)
					' A missing array yields a blank record of spaces, as long as the
					' marshalled size of sHPInt.
					If byteArray Is Nothing Then
						Return New String(CChar(Space(1)), size)
					End If
					Dim myStr As String = ""
					' Each byte becomes exactly one character, so the result is as long as the
					' record (166 for HP).
					For Each b As Byte In byteArray
						myStr &= Chr(b).ToString
					Next
					Return myStr
				Catch e As System.Exception
					Call MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			Private Shared Function StringToByteArray(ByVal [str] As String) As Byte()
				Try
					Dim encoding As New UnicodeEncoding
					' UTF-16 gives two bytes per character, so a 166-character record string
					' becomes 332 bytes. This is not the on-disk byte layout.
					Return encoding.GetBytes([str])
				Catch e As System.Exception
					Call MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
		End Structure
#End Region

#Region "QDBI Version"
		''' <summary>
		''' QDBI record layout, which comes to 219 bytes by the same rule. Most widths differ
		''' from the HP layout, DiNo is absent and SeqNo is added at the end, so neither
		''' structure can read the other format's records.
		''' </summary>
		<StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)>
		Private Structure QDBIStruct
			''' <summary>
			''' RefDist Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist() As Char
			''' <summary>
			''' RefYear Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char
			''' <summary>
			''' No Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
			''' <summary>
			''' YrNo Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char
			''' <summary>
			''' DateStamp Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateStamp() As Char
			''' <summary>
			''' DateEnt Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateEnt() As Char
			''' <summary>
			''' Desc Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
			''' <summary>
			''' Acctclass Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char
			''' <summary>
			''' Amount Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount() As Char
			''' <summary>
			''' GlOb Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlOb() As Char
			''' <summary>
			''' ReconAmount Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend ReconAmount() As Char
			''' <summary>
			''' ReconOb Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ReconOb() As Char
			''' <summary>
			''' Kind Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Kind() As Char
			''' <summary>
			''' PostType Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PostType() As Char
			''' <summary>
			''' UseXrGlObFlag Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UseXrGlObFlag() As Char
			''' <summary>
			''' DebitObjtFlag Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DebitObjtFlag() As Char
			''' <summary>
			''' DebitObjt Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DebitObjt() As Char
			''' <summary>
			''' Filler Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Filler() As Char
			''' <summary>
			''' Deposit Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Deposit() As Char
			''' <summary>
			''' AuditDate Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
			''' <summary>
			''' AuditId Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
			''' <summary>
			''' AuditTime Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
			''' <summary>
			''' SeqNo Field
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SeqNo() As Char
			''' <summary>
			''' convert the fields in the structure to a string
			''' </summary>
			''' <returns>string of the values in the structure</returns>
			Friend Function AsString() As String
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim data(Marshal.SizeOf(Me) - 1) As Byte
					Dim i As System.IntPtr
					i = Marshal.AllocHGlobal(size)
					Try
						Marshal.StructureToPtr(Me, i, True)
						Marshal.Copy(i, data, 0, size)
					Finally
						Marshal.FreeHGlobal(i)
					End Try
					Return ByteArrayToString(data)
				Catch e As System.Exception
					' These messages are the same as the HP version's, so the text alone does
					' not tell which layout failed.
					Call MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim i As System.IntPtr
					If str IsNot Nothing AndAlso str.Length < size Then str = str.PadRight(size)
					i = Marshal.StringToHGlobalAnsi(str)
					Dim MyStruct1 As QDBIStruct = CType(Marshal.PtrToStructure(i, Me.GetType), QDBIStruct)
					Marshal.FreeHGlobal(i)
					Return MyStruct1
				Catch e As System.Exception
					Call MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim size As Integer = Marshal.SizeOf(sQDBIInt)
					' A missing array yields spaces as long as the marshalled size of
					' sQDBIInt.
					If byteArray Is Nothing Then
						Return New String(CChar(Space(1)), size)
					End If
					Dim myStr As String = ""
					' The result is one character per byte, 219 characters for a QDBI record.
					For Each b As Byte In byteArray
						myStr &= Chr(b).ToString
					Next
					Return myStr
				Catch e As System.Exception
					Call MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			Private Shared Function StringToByteArray(ByVal [str] As String) As Byte()
				Try
					Dim encoding As New UnicodeEncoding
					Return encoding.GetBytes([str])
				Catch e As System.Exception
					Call MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
		End Structure
#End Region

	End Structure
#End Region

#Region "public interface for BALANCE_POST structure"
	Partial Public Structure BALANCE_POST
		Implements IMasterfileRetriever

#Region "Custom Properties"
		Public Tag As Object

		Public ExtraData As Dictionary(Of String, Object)

		Public IsDirty As Boolean

#End Region

#Region "Fields"
		Public DiNo As String
		Public DatePaid As Date
		Public TransType As String
		Public RefType As String
		Public RefNo As String
		Public ExpAmount As Double
		Public EncAmount As Double
		Public PreEncAmount As Double
		Public PendAmount As Double
		Public BdgAmount As Double
		Public Acctclass As String

		''' <summary>
		''' These default instances serve as size probes for GetSize. Their arrays stay Nothing,
		''' which does not change the marshalled size.
		''' </summary>
		Private Shared sHPInt As HPStruct = New HPStruct
		Private Shared sQDBIInt As QDBIStruct = New QDBIStruct
#End Region

		''' <summary>
		''' Structures cannot declare a parameterless constructor, so the argument only selects
		''' this one and is otherwise ignored. A value made with New BALANCE_POST() or left at
		''' its default has Tag and ExtraData set to Nothing.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
		End Sub

		''' <summary>
		''' This returns the byte length of one record in the named format.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			Dim RetVal As Integer
			' The name is trimmed and upper-cased first, so "qdbi" gets the QDBI size, while
			' Nothing, an empty string and any other text all get the HP size.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					RetVal = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
				Catch e As Exception
					Call MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>BALANCE_POST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>BALANCE_POST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			Else
				Try

					RetVal = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
				Catch e As Exception
					Call MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>BALANCE_POST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>BALANCE_POST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End If
			Return RetVal
		End Function
	End Structure

#End Region

End Class
