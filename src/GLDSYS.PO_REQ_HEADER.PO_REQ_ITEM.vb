' Converts fixed-width purchase requisition records between text and field structures through
' unmanaged marshaling, and reports record sizes by layout name. For the header, QDBIStruct maps
' each field to a fixed run of one-byte ANSI characters. AsString writes the structure into
' unmanaged memory and reads the bytes back as a string, and FromString does the reverse from a
' padded string. PO_REQ_ITEM holds item fields as ordinary .NET values and keeps shared layout
' instances that serve as size arguments. Every helper shows a message box on failure and then
' rethrows as ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
#Region "Structure Imports"
	Partial Public Structure PO_REQ_HEADER : Implements IMasterfileRetriever

		''' <summary>
		''' Sequential layout with Pack 1 and ANSI characters makes each Char one byte with no
		''' padding between fields, so fields sit back to back in declaration order. The record size
		''' is the sum of the SizeConst values, 3+4+6+6+2+30 and so on, which gives 258 bytes;
		''' resizing, reordering or inserting a field shifts every later field's position in the
		''' text.
		''' </summary>
		<StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)>
		Private Structure QDBIStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PrRefYear() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PrNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PoNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ConfMsg() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend BoardDesc() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ShipAddress() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DatePrinted() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateAdded() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChged() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Site() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SoNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RemoteReqStatus() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Requestor() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FinApprovedFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HoldBudFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HoldBoardFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReleasedFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RequiredDeliveryDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BuyerCode() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RemoteAdminAppFlag() As Char
			''' <summary>
			''' Filler and Rfu3 still occupy their bytes, and removing either would move every field
			''' after it.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RemoteVeNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RemoteVeAddrNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RemoteDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend TaxPct() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Kind() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SignedOffToPurch() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarehouseNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend CreatedFromReqNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PoType() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrintCount() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OrigPrintDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend CommodityCode() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CoNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend VeCoNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Rfu3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DiscountPct() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend ControlNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Queue() As Char

			''' <summary>
			''' Produces the flat text form of the record, one character per marshaled byte, so the
			''' result is 258 characters long.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim arr(Marshal.SizeOf(Me) - 1) As Byte
					Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
					Try
						' Each Char array is marshaled into its fixed byte run and converted to
						' single bytes of the system ANSI code page.
						Marshal.StructureToPtr(Me, ptr, True)
						Marshal.Copy(ptr, arr, 0, size)
					Finally
						' Freed in Finally so the unmanaged block is released even when the copy
						' throws.
						Marshal.FreeHGlobal(ptr)
					End Try
					Return ByteArrayToString(arr)
				Catch ex As Exception
					' The message box appears before the throw, and the new ApplicationException
					' carries the caught message and stack trace as text only, not as an inner
					' exception.
					MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Returns a new structure and leaves Me unchanged. Fields are filled by position from
			''' the start of str, and a shorter str is first padded with spaces to the full record
			''' length in characters.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					' Padding to 258 characters makes the unmanaged ANSI buffer at least one full
					' record long before PtrToStructure reads it. For example, "ABC" becomes ABC
					' plus 255 spaces, so RefDist gets A, B and C and every other field gets
					' spaces. A longer string is not cut, and only its first 258 bytes are read.
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					' PtrToStructure copies each fixed-width byte run back into its Char array in
					' declaration order.
					Dim myStruct As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
					Marshal.FreeHGlobal(ptr)
					Return myStruct
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim size As Integer = Marshal.SizeOf(sQDBIInt)
					' A Nothing array yields a record-length string of spaces, the same blank form
					' that FromString pads to.
					If byteArray Is Nothing Then Return New String(CChar(Space(1)), size)
					Dim str As String = ""
					' Each byte becomes one character through Chr, so the string length equals the
					' byte count; values above 127 go through Chr's code-page mapping.
					For Each byteData As Byte In byteArray
						str &= (Chr(byteData).ToString)
					Next
					Return str
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					' UnicodeEncoding produces little-endian UTF-16 with two bytes per character,
					' so "AB" gives four bytes, not the one-byte-per-character form that
					' ByteArrayToString reads.
					Dim myEncoding As New UnicodeEncoding
					Return myEncoding.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

		End Structure
	End Structure

	Partial Public Structure PO_REQ_ITEM : Implements IMasterfileRetriever

		''' <summary>
		''' Tag and ExtraData are Nothing on a default-initialized item; only the constructor below
		''' creates them.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)

		Public IsDirty As Boolean

		Public RefDist As String
		Public RefYear As String
		Public PrNo As String
		Public LineNo As String
		Public Quantity As Double
		Public UnitIssue As String
		Public Price As Double
		Public AcctLine As String
		Public SubjTax As String
		Public AcctSplit As String
		Public SkNo As String
		Public Status As String
		Public ItemNo As String
		Public Kind As String
		Public Asset As String
		Public AuditDate As Date
		Public AuditId As String
		Public AuditTime As Integer
		Public DiscountFlag As String
		Public DiscountPct As Double
		Public DiscountAmt As Double

		''' <summary>
		''' Default instances whose field contents do not affect Marshal.SizeOf; GetSize uses them
		''' only to name the layout type being measured.
		''' </summary>
		Private Shared sHPInt As HPStruct
		Private Shared sQDBIInt As QDBIStruct

		''' <summary>
		''' The parameter is never read; calling this constructor is what allocates Tag and
		''' ExtraData.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
		End Sub
#Region " Inserts and Updates "

		''' <summary>
		''' The value is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects the QDBI
		''' layout. Any other value, including Nothing or an empty string, returns the HP layout
		''' size.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					Return Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				Try
					' Every format name other than QDBI reaches this branch, so GetSize("QDB") or
					' GetSize(Nothing) both return the HP record size.
					Return Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If

		End Function
#End Region

	End Structure
#End Region
End Class
