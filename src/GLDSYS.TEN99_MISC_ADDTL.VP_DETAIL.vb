Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetPrompt
Imports System.Text

Partial Public Class GLDSYS

Partial Public Structure TEN99_MISC_ADDTL : Implements IMasterfileRetriever
	
	Partial Private Structure HPStruct 
		

		''' <summary>
		''' Builds a new HPStruct from a fixed-width record string and leaves Me unchanged, since Me
		''' only supplies the layout's size and type. The string is widened to the marshalled size
		''' and copied into unmanaged memory as one ANSI byte per character. The bytes are then read
		''' back into the fields in declaration order.
		''' </summary>
		Friend Function FromString(ByVal str As String) As HPStruct
			Try
				Marshal.SizeOf(Me)
				' PadRight adds trailing spaces up to the marshalled size. Against a 600-byte
				' layout, "AB" becomes "AB" plus 598 spaces, so every later field reads spaces
				' rather than whatever follows in memory. A longer string is not cut, because
				' PtrToStructure reads only the first size bytes. A Nothing input is passed
				' through unpadded.
				Dim myptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
				' PtrToStructure copies the bytes into a fresh boxed HPStruct and CType unboxes
				' it. The returned value therefore owns its char arrays and does not point into
				' the unmanaged buffer.
				Dim retStruct As HPStruct = CType(Marshal.PtrToStructure(myptr, Me.GetType()), HPStruct)
				' The buffer can be released before returning because the structure built on the
				' line above holds its own copies of the data.
				Marshal.FreeHGlobal(myptr)
				Return retstruct
			Catch ex As Exception
				' The message box blocks until it is dismissed. Only then is the failure raised
				' again as an ApplicationException whose text carries the original message and
				' stack trace.
				MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End Function 
		
		''' <summary>
		''' Turns each byte into the character Chr gives for it, one character per byte, so a
		''' 40-byte array yields a 40-character string. A Nothing array yields a string of spaces as
		''' long as the shared sHPInt layout, so callers still get a full-width blank record.
		''' </summary>
		Private Shared Function ByteArrayToString ( ByVal byteArray As Byte() ) As String
			Try
				Dim myStructSize As Integer
				' The size is used only by the Nothing case below. A non-null array keeps its own
				' length.
				mystructSize = Marshal.SizeOf(GLDSYS.TEN99_MISC_ADDTL.sHPInt)
				If byteArray Is Nothing Then
					' Option Strict Off lets the one-space String from Space(1) convert to the
					' Char that this String constructor needs, giving mystructsize spaces.
					Return New String(Space(1), mystructsize)
				Else
					Dim myString As String = ""
					' Chr maps byte values 128 to 255 through the current ANSI code page, so the
					' text for those bytes depends on the machine's locale. Each += builds a new
					' string, so the work grows with the square of the record length.
					For Each b As Byte In byteArray
						myString += Chr(b).ToString
					Next
					Return myString
				End If
			Catch ex As Exception
				MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End Function 
		
		''' <summary>
		''' Encodes as UTF-16 little-endian, two bytes per character, so "AB" becomes the four bytes
		''' 41 00 42 00. This is not the inverse of ByteArrayToString, which maps one byte to one
		''' character. Feeding these bytes back through it would place a zero character after each
		''' letter.
		''' </summary>
		Private Shared Function StringToByteArray ( ByVal str As String ) As Byte()
			Try
				Return ( New UnicodeEncoding() ).GetBytes( str )
			Catch ex As Exception
				MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End Function 
	End Structure 
	
	''' <summary>
	''' Fixed-width QDBI layout for TEN99_MISC_ADDTL, in which every field is a char array of
	''' constant length and the declaration order is the byte order of the record. The widths sum to
	''' 1195 characters. That is 37 for the six leading fields, 600 for the twenty 30-wide
	''' descriptions, 280 for the twenty 14-wide amounts and 278 for the four trailing fields.
	''' </summary>
	Private Structure QDBIStruct 
		''' <summary>
		''' SizeConst fixes each column width when the structure is marshalled. Changing any of
		''' these values moves every field declared after it and changes what GetSize reports.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TnmaTaxYr() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend TnmaDiNo() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TnmaVeNo() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TnmaAuditId() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TnmaAuditDate() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TnmaAuditTime() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_1() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_2() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_3() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_4() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_5() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_6() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_7() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_8() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_9() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_10() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_11() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_12() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_13() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_14() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_15() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_16() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_17() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_18() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_19() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TnmaDesc_20() As Char 
		''' <summary>
		''' Amounts in this layout are 14-character columns, not binary numbers.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_1() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_2() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_3() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_4() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_5() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_6() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_7() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_8() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_9() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_10() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_11() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_12() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_13() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_14() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_15() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_16() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_17() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_18() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_19() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend TnmaAmount_20() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TnmaStateCode() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Tnma2ndTinNotice() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=19)> Friend TnmaMiscFlagsRfu() As Char 
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=256)> Friend TnmaRfu() As Char 
		

		''' <summary>
		''' Produces the record string in three steps. Me is marshalled into unmanaged memory, those
		''' bytes are copied into a managed array, and ByteArrayToString maps each byte to one
		''' character. The result's length therefore equals Marshal.SizeOf(Me).
		''' </summary>
		Friend Function AsString() As String
			Try
				Dim myStructSize As Integer
			
				mystructsize = Marshal.SizeOf(Me)
				' The array and the unmanaged block are both sized from Marshal.SizeOf(Me), so the
				' Copy below moves exactly one record with no slack.
				Dim mybytearray(Marshal.SizeOf(Me) - 1) As Byte
				Dim myptr As IntPtr = Marshal.AllocHGlobal(mystructsize)
				Try
					' Each char array is written as its SizeConst bytes at the field's offset in
					' the block.
					Marshal.StructureToPtr(Me, myptr, True)
					Marshal.Copy(myptr, mybytearray, 0, mystructsize)
				Finally
					' Finally frees the unmanaged block whether StructureToPtr and Copy succeed or
					' throw.
					Marshal.FreeHGlobal(myptr)
				End Try
			    
				Return ByteArrayToString(mybytearray)
			Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End Function 
		

		''' <summary>
		''' Applies the same padding and read-back as the HPStruct version, here to the QDBI layout.
		''' For the 1195-character record, an input of "2" becomes "2" plus 1194 spaces before
		''' conversion.
		''' </summary>
		Friend Function FromString(ByVal str As String) As QDBIStruct
			Try
				Marshal.SizeOf(Me)
				Dim myptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
				Dim retStruct As QDBIStruct = CType(Marshal.PtrToStructure(myptr, Me.GetType()), QDBIStruct)
				Marshal.FreeHGlobal(myptr)
				Return retstruct
			Catch ex As Exception
				MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End Function 
		
		''' <summary>
		''' Does the same byte-to-character mapping as the HPStruct version. Only the blank fallback
		''' differs: it takes its length from the shared sQDBIInt.
		''' </summary>
		Private Shared Function ByteArrayToString ( ByVal byteArray As Byte() ) As String
			Try
				Dim myStructSize As Integer
				mystructSize = Marshal.SizeOf(GLDSYS.TEN99_MISC_ADDTL.sQDBIInt)
				If byteArray Is Nothing Then
					Return New String(Space(1), mystructsize)
				Else
					Dim myString As String = ""
					For Each b As Byte In byteArray
						myString += Chr(b).ToString
					Next
					Return myString
				End If
			Catch ex As Exception
				MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End Function 
		
		''' <summary>
		''' Uses the same UTF-16 encoding as the HPStruct version, at two bytes per character.
		''' </summary>
		Private Shared Function StringToByteArray ( ByVal str As String ) As Byte()
			Try
				Return ( New UnicodeEncoding() ).GetBytes( str )
			Catch ex As Exception
				MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End Function 
	End Structure 
End Structure 

Partial Public Structure VP_DETAIL : Implements IMasterfileRetriever
	''' <summary>
	''' Set only by the New(dummy) constructor; a default-initialized value leaves it Nothing.
	''' </summary>
	Public Tag As Object
	''' <summary>
	''' Stays Nothing when the value comes from the default structure initializer, since only
	''' New(dummy) creates the dictionary. Code adding entries must check for Nothing first.
	''' </summary>
	Public ExtraData As Dictionary(Of String, Object)
	''' <summary>
	''' Nothing in this structure reads or sets it.
	''' </summary>
	Public IsDirty As Boolean
	Public VpdDiGl As String
	Public VpdNo As String
	Public VpdDiNoRef As String
	Public VpdWrNo As String
	''' <summary>
	''' DateTime fields start at DateTime.MinValue in a default-initialized value.
	''' </summary>
	Public VpdDate As DateTime
	Public VpdSsn As String
	Public VpdDesc As String
	Public VpdTransSource As String
	Public VpdAmount As Double
	Public VpdAuditDate As DateTime
	Public VpdAuditId As String
	Public VpdAuditTime As Integer
	''' <summary>
	''' These shared instances exist so GetSize can measure each layout. One instance of each layout
	''' serves every VP_DETAIL value.
	''' </summary>
	Private Shared sHPInt As HPStruct = New HPStruct()
	Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()
	
	''' <summary>
	''' The argument is ignored. A Visual Basic structure cannot declare a parameterless instance
	''' constructor, so a parameter is needed for this initialization to run.
	''' </summary>
	Public Sub New(ByVal dummy As String)
		Tag = New Object()
		ExtraData = New Dictionary(Of String, Object)()
	End Sub
    
	''' <summary>
	''' Returns the marshalled byte length of the QDBI or the HP layout. The choice uses the
	''' trimmed, upper-cased comparison with "QDBI", so " qdbi " selects QDBI and anything else,
	''' including Nothing, selects HP.
	''' </summary>
	Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
		If Trim(UCase(DataFormatString)) = "QDBI" Then
			Try
				Return Marshal.SizeOf(sQDBIInt)
			Catch ex As Exception
				MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>VP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>VP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		Else
			Try
				Return Marshal.SizeOf(sHPInt)
			Catch ex As Exception
				MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>VP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>VP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End If
	End Function
End Structure
End Class
