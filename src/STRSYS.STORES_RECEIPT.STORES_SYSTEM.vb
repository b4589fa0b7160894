' Converts STORES_RECEIPT records between fixed-width text and the record's fields, and declares
' the fields of the STORES_SYSTEM record. FromString picks one of two nested layouts by the format
' string: QDBI, or HP for anything else. It marshals the text into that layout's char arrays, then
' passes each array through a QSSHPNET helper into the matching record field. Each nested layout
' can also marshal itself back to text through AsString, one character per byte. Every failure
' shows a message box and is then rethrown as an ApplicationException that carries the original
' message and stack trace in its text.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS
	
	
	Partial Public Structure STORES_RECEIPT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		
		''' <summary>
		''' Builds a new record from one line of text; this instance's own record fields are not
		''' changed. Fields that the chosen branch does not assign keep whatever the New
		''' STORES_RECEIPT(Nothing) constructor gave them. For example, the QDBI branch never sets
		''' Zero or Rfu.
		''' </summary>
		Public Function FromString(str As String, DataFormatString As String) As STORES_RECEIPT
			Try
				Dim rRecord As STORES_RECEIPT = New STORES_RECEIPT(Nothing)
				' Trimming and upper-casing let " qdbi " select the QDBI layout. Every other
				' value, including an empty or Nothing string, falls to the HP layout.
				Select Case Trim(UCase(DataFormatString)) 
					Case "QDBI"
						' sQDBIInt is overwritten on each call. Its FromString uses Me only for
						' the layout size and type, so the old contents do not affect the result.
						sQDBIInt = sQDBIInt.FromString(str)
						' QDBI has a single division, warehouse and year group. The same RefDiNo,
						' RefWhNo and RefYrNo arrays therefore feed the plain, "1", unprefixed and
						' Sk-prefixed copies of those fields. The HP layout reads a separate array
						' for each copy.
						rRecord.RefDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
						rRecord.RefWhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefWhNo))
						rRecord.RefYrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefYrNo))
						rRecord.SoNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SoNo))
						rRecord.RefDiNo1 = QSSHPNET.DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
						rRecord.RefWhNo1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefWhNo))
						' The four-character QDBI year is stored unchanged in RefYrNo, but
						' RefYrNo1, YrNo and SkYrNo go through QDBIYearToVBStr with "XX".
						rRecord.RefYrNo1 = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
						rRecord.SoNo1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SoNo))
						rRecord.LineNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LineNo))
						rRecord.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
						rRecord.WhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefWhNo))
						rRecord.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
						rRecord.SkDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
						rRecord.SkWhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefWhNo))
						rRecord.SkYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
						rRecord.SkNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SkNo))
						' The QDBI numeric fields are twelve characters wide and all use
						' QDBISignedNumToVar with 2. The HP branch uses a different converter for
						' each of these fields, so a change to either layout also needs the
						' matching converter.
						rRecord.ReceiptAmt = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.ReceiptAmt), 2)
						rRecord.Value = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Value), 2)
						rRecord.RatioUoo = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RatioUoo), 2)
						rRecord.RatioUoi = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RatioUoi), 2)
						rRecord.DamagedFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DamagedFlag))
						' QDBI dates are eight characters read with HPUnsignedNumToVBDate. HP
						' dates are four characters read with COMPToVBDate.
						rRecord.DateStamp = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
						rRecord.DateAdded = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateAdded))
						rRecord.DateChged = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateChged))
						rRecord.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdAdd))
						rRecord.OprIdChg = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdChg))
						rRecord.TimeStamp = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TimeStamp), 0)
					Case Else
						' sHPInt is a scratch value overwritten on each call, just as sQDBIInt is
						' in the QDBI branch.
						sHPInt = sHPInt.FromString(str)
						rRecord.RefDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDiNo))
						rRecord.RefWhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefWhNo))
						rRecord.RefYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYrNo))
						rRecord.SoNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SoNo))
						rRecord.Zero = QSSHPNET.HPStrToVBStr(New String(sHPInt.Zero))
						rRecord.RefDiNo1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDiNo1))
						rRecord.RefWhNo1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefWhNo1))
						rRecord.RefYrNo1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYrNo1))
						rRecord.SoNo1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.SoNo1))
						rRecord.LineNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.LineNo))
						rRecord.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
						rRecord.WhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.WhNo))
						rRecord.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
						rRecord.SkDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkDiNo))
						rRecord.SkWhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkWhNo))
						rRecord.SkYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkYrNo))
						rRecord.SkNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkNo))
						' ReceiptAmt, Value and the two ratios use three different converters in
						' this layout, each on a field of the width declared in HPStruct.
						rRecord.ReceiptAmt = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ReceiptAmt), 0)
						rRecord.Value = QSSHPNET.COMP3ToVar(New String(sHPInt.Value), 9, 2)
						rRecord.RatioUoo = QSSHPNET.COMPToVar(New String(sHPInt.RatioUoo), 0)
						rRecord.RatioUoi = QSSHPNET.COMPToVar(New String(sHPInt.RatioUoi), 0)
						rRecord.DamagedFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.DamagedFlag))
						rRecord.DateStamp = QSSHPNET.COMPToVBDate(New String(sHPInt.DateStamp))
						rRecord.DateAdded = QSSHPNET.COMPToVBDate(New String(sHPInt.DateAdded))
						rRecord.DateChged = QSSHPNET.COMPToVBDate(New String(sHPInt.DateChged))
						rRecord.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdAdd))
						rRecord.OprIdChg = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdChg))
						rRecord.TimeStamp = QSSHPNET.COMPToVar(New String(sHPInt.TimeStamp), 0)
						rRecord.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
				End Select
				FromString = rRecord
			Catch excp As Exception
				' The message box is modal, so the throw waits until it is dismissed. The new
				' exception holds the original message and stack trace only as text, not as an
				' InnerException.
				MsgBox("Error in Public FromString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString,0)
				Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
			End Try
		End Function 

        ''' <summary>
        ''' The obj argument is not used. The text comes from this instance's AsString with the same
        ''' format string.
        ''' </summary>
        Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The record comes back boxed as IMasterfileRetriever, so it is a separate value from this
        ''' instance.
        ''' </summary>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

		''' <summary>
		''' HP layout, 136 single-byte characters in declaration order. Each char array is
		''' marshalled inline at exactly its SizeConst width, so reordering or resizing a field
		''' shifts every later field in the text.
		''' </summary>
		Private Structure HPStruct
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend RefDiNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend RefWhNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend RefYrNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 6)> Friend SoNo As Char()
			''' <summary>
			''' Zero and the final Rfu exist only in the HP layout, and only the HP branch copies
			''' them into the record.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 4)> Friend Zero As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend RefDiNo1 As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend RefWhNo1 As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend RefYrNo1 As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 6)> Friend SoNo1 As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 4)> Friend LineNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend DiNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend WhNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend YrNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend SkDiNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend SkWhNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend SkYrNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 6)> Friend SkNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 6)> Friend ReceiptAmt As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 6)> Friend Value As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 4)> Friend RatioUoo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 4)> Friend RatioUoi As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend DamagedFlag As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 4)> Friend DateStamp As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 4)> Friend DateAdded As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 4)> Friend DateChged As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 4)> Friend OprIdAdd As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 4)> Friend OprIdChg As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 4)> Friend TimeStamp As Char()
			''' <summary>
			''' These 40 trailing characters bring the layout total to 136.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 40)> Friend Rfu As Char()
			
			''' <summary>
			''' Marshals this layout into a temporary unmanaged block and copies the bytes out. It
			''' then turns them into a string with one character per byte, so the result is 136
			''' characters long.
			''' </summary>
			Friend Function AsString() As String
				Dim Result As String
				Try
					Dim iLen As Integer
					Dim pHP As IntPtr
					Dim bBytes() As Byte
					' The size and the byte array both come from Marshal.SizeOf, so the copy
					' covers indices 0 to 135 and never exceeds the block.
					iLen = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					ReDim bBytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
					pHP = System.Runtime.InteropServices.Marshal.AllocHGlobal(iLen)
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pHP, True)
						System.Runtime.InteropServices.Marshal.Copy(pHP, bBytes, 0, iLen)
					Finally
						' The Finally frees the block even when marshalling or copying throws.
						System.Runtime.InteropServices.Marshal.FreeHGlobal(pHP)
					End Try
					Result = ByteArrayToString(bBytes)
				Catch excp As Exception
					MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString,0)
					Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
				End Try
				AsString = Result
			End Function 
			
			''' <summary>
			''' The result is a new value. Me only supplies the layout size and type, so calling
			''' this on a default instance works.
			''' </summary>
			Friend Function FromString(ByVal str As String) As STORES_RECEIPT.HPStruct
				Dim Result As STORES_RECEIPT.HPStruct
				Try
					Dim iLen As Integer
					Dim pHP As IntPtr
					Dim tmpHP As Object
					iLen = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' StringToHGlobalAnsi writes str as ANSI followed by a null, and
					' PtrToStructure reads the full layout width from that block, so a shorter str
					' is first padded with spaces to the 136 characters of this layout.
					pHP = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
					' PtrToStructure reads exactly the layout width. Characters past position 136
					' are ignored; for example, a 150-character string yields the same fields as
					' its first 136 characters.
					tmpHP = System.Runtime.InteropServices.Marshal.PtrToStructure(pHP, Me.GetType)
					' A Nothing str reaches PtrToStructure as a zero pointer. A Nothing result
					' becomes the default structure, whose char arrays are all Nothing.
					Result = If(tmpHP Is Nothing, Nothing, CType(tmpHP, STORES_RECEIPT.HPStruct))
					' PtrToStructure has already copied the characters into new managed arrays, so
					' the ANSI block can be freed here.
					System.Runtime.InteropServices.Marshal.FreeHGlobal(pHP)
				Catch excp As Exception
					MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString,0)
					Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
				End Try
				FromString = Result
			End Function 
			
			''' <summary>
			''' Turns marshalled bytes back into text. Chr maps bytes above 127 through the current
			''' ANSI code page.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Dim Result As String
				Try
					Dim ilen As Integer
					Dim sb As Text.StringBuilder
					Dim b As Byte
					' The layout width is used only for the Nothing case below.
					ilen = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then
						' A Nothing array yields a string of spaces as wide as the HP layout, 136
						' characters.
						Result = New String(CChar(Space(1)), ilen)
					Else
						sb = New Text.StringBuilder
						For Each b In byteArray
							sb.Append(Chr(b))
						Next 
						Result = sb.ToString()
					End If
				Catch excp As Exception
					MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString,0)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
				End Try
				ByteArrayToString = Result
			End Function 
			
			''' <summary>
			''' Produces UTF-16 little-endian bytes, two per character, so a 136-character string
			''' gives 272 bytes, not the 136 of the layout. A Nothing str makes GetBytes throw,
			''' which is rethrown as an ApplicationException.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding1 As New System.Text.UnicodeEncoding()
					Return encoding1.GetBytes(str)
				Catch excp As Exception
					MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString,0)
					Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
				End Try
			End Function 
		End Structure 
		
		''' <summary>
		''' QDBI layout, 123 single-byte characters. It has no Zero, repeated key groups or Rfu,
		''' while its numeric fields are 12 characters wide and its dates and operator fields are 8.
		''' </summary>
		Private Structure QDBIStruct
			''' <summary>
			''' Three characters here, against two in the HP layout; FromString reduces this field
			''' with DeflateString.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 3)> Friend RefDiNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend RefWhNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 4)> Friend RefYrNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 6)> Friend SoNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 4)> Friend LineNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 6)> Friend SkNo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 12)> Friend ReceiptAmt As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 12)> Friend Value As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 12)> Friend RatioUoo As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 12)> Friend RatioUoi As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 2)> Friend DamagedFlag As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 8)> Friend DateStamp As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 8)> Friend DateAdded As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 8)> Friend DateChged As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 8)> Friend OprIdAdd As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 8)> Friend OprIdChg As Char()
			<MarshalAs(UnmanagedType.ByValArray , SizeConst := 8)> Friend TimeStamp As Char()
			
			''' <summary>
			''' Works like the HP AsString, but the result is 123 characters long.
			''' </summary>
			Friend Function AsString() As String
				Dim Result As String
				Try
					Dim iLen As Integer
					Dim pHP As IntPtr
					Dim bBytes() As Byte
					iLen = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					ReDim bBytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
					pHP = System.Runtime.InteropServices.Marshal.AllocHGlobal(iLen)
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pHP, True)
						System.Runtime.InteropServices.Marshal.Copy(pHP, bBytes, 0, iLen)
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(pHP)
					End Try
					Result = ByteArrayToString(bBytes)
				Catch excp As Exception
					MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString,0)
					Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
				End Try
				AsString = Result
			End Function 
			
			''' <summary>
			''' Works like the HP FromString: the text is padded to 123 characters, anything beyond
			''' that is ignored, and a Nothing str gives the default structure.
			''' </summary>
			Friend Function FromString(ByVal str As String) As STORES_RECEIPT.QDBIStruct
				Dim Result As STORES_RECEIPT.QDBIStruct
				Try
					Dim iLen As Integer
					Dim pHP As IntPtr
					Dim tmpHP As Object
					iLen = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' As in the HP layout, a shorter str is first padded with spaces to the 123
					' characters this layout reads.
					pHP = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
					tmpHP = System.Runtime.InteropServices.Marshal.PtrToStructure(pHP, Me.GetType)
					Result = If(tmpHP Is Nothing, Nothing, CType(tmpHP, STORES_RECEIPT.QDBIStruct))
					System.Runtime.InteropServices.Marshal.FreeHGlobal(pHP)
				Catch excp As Exception
					MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString,0)
					Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
				End Try
				FromString = Result
			End Function 
			
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Dim Result As String
				Try
					Dim ilen As Integer
					Dim sb As Text.StringBuilder
					Dim b As Byte
					' Taken from sQDBIInt, so a Nothing array yields 123 spaces here.
					ilen = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
					If byteArray Is Nothing Then
						Result = New String(CChar(Space(1)), ilen)
					Else
						sb = New Text.StringBuilder
						For Each b In byteArray
							sb.Append(Chr(b))
						Next 
						Result = sb.ToString()
					End If
				Catch excp As Exception
					MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString,0)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
				End Try
				ByteArrayToString = Result
			End Function 
			
			''' <summary>
			''' Produces two bytes per character, like the HP copy, not the single-byte layout
			''' width.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding1 As New System.Text.UnicodeEncoding()
					Return encoding1.GetBytes(str)
				Catch excp As Exception
					MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString,0)
					Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
				End Try
			End Function 
		End Structure 
		
	End Structure 
	
	Partial Public Structure STORES_SYSTEM
        Implements TELTANORNetBase.IMasterfileRetriever
        Public Tag As Object
        ''' <summary>
        ''' Being a reference inside a structure, the same dictionary is shared by every copy of
        ''' this record. An entry added through one copy shows in the others.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiNo As String
        Public WhNo As String
        Public YrNo As String
        Public DefaultTax As Double
        Public SurchgPer As Double
        Public AddSurcharge As String
        Public GenPoRec As String
        Public PoFu As String
        Public PoOb As String
        Public PrintPo As String
        Public UsingFin As String
        Public OneAcct As String
        Public EditSc As String
        Public EditWh As String
        Public EditWl As String
        Public LevelRestrict As String
        Public Level1Flag As String
        Public Level2Flag As String
        Public Level3Flag As String
        Public Rfu As String
        Public WhScAcctclass As String
        Public WhRvAcctclass As String
        Public WhRfAcctclass As String
        Public ScScAcctclass As String
        Public ScRfAcctclass As String
        Public SkScAcctclass As String
        Public SkRfAcctclass As String
        Public AdjObject As String
        Public RecObject As String
        Public SkObject As String
        Public RestockFee As Double
        Public RestockFeeInd As String
        Public IssExtDays As String
        Public DateFlag As String
        ''' <summary>
        ''' Marshalled inline as eleven four-byte integers. Like any array field, it is Nothing
        ''' until assigned, and copies of the structure share the same array.
        ''' </summary>
        <ArraySize(11)> <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=11, ArraySubType:=System.Runtime.InteropServices.UnmanagedType.I4)> Public DateControl() As Integer 'DTNMES
        Public GlMode As String
        Public DateAdded As Date
        Public DateChged As Date
        Public OprIdAdd As String
        Public OprIdChg As String
        Public TimeStamp As Integer
        Public AdjOffsetAcct As String
        Public RecOffsetAcct As String
        Public SkOffsetAcct As String
        Public AssetAcct As String

    End Structure 
End Class
