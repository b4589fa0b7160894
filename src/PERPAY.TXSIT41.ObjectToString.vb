' Lets the TXSIT41 record of PERPAY travel as text through the IMasterfileRetriever interface.
' ObjectToString and StringToObject only hand off to AsString and FromString with the caller's
' DataFormatString. The nested HPStruct describes a fixed-width record of 562 characters as a run
' of inline character arrays. Its own AsString turns one instance into text by marshalling it into
' unmanaged memory, copying the raw bytes out and passing them to ByteArrayToString. Field order
' and SizeConst values alone fix where each value sits in those bytes, and Option Strict Off lets
' the file use implicit narrowing conversions and late binding.
Option Strict Off
Option Explicit On

Imports TELTANOR.CUSTOMERS_Services
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports System.Security
Imports System.Runtime.InteropServices

Imports TELTANOR.CUSTOMERS_Interfaces
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY


 Partial Public Structure TXSIT41
	 Implements IMasterfileRetriever

	''' <summary>
	''' Formats this structure's own data with the AsString overload that takes a format string. The
	''' obj argument is not read, so the text always describes the instance the call is made on.
	''' </summary>
	Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
		Return AsString(DataFormatString)
	End Function

	''' <summary>
	''' TXSIT41 is a structure, so returning it through the interface boxes a copy of the record
	''' FromString reads.
	''' </summary>
	Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
		' Both directions pass DataFormatString straight through unchanged, so the choice of
		' format lives entirely in AsString and FromString rather than in these interface members.
		Return FromString(str, DataFormatString)
	End Function


#Region " Original Interface "

	Partial Private Structure HPStruct

		''' <summary>
		''' These are the header fields of the layout. With sequential layout, EffDate takes
		''' characters 0 to 3, AuditDate 4 to 7, AuditId 8 to 11, Comment 12 to 41, SupRate 42 to
		''' 43, Whallow 44 to 47 and FedDedMax 48 to 51, so the header spans 52 characters. Changing
		''' any SizeConst here moves every field declared below it.
		''' </summary>
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41EffDate() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41AuditDate() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41AuditId() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> Friend Txsit41Comment() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41SupRate() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41Whallow() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41FedDedMax() As Char
		''' <summary>
		''' Thirty one-character MStat fields follow at characters 52 to 81. They are separate
		''' fields, not one array, so MStat_1 through MStat_30 sit back to back and the whole set
		''' comes before any Over field.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_1() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_2() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_3() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_4() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_5() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_6() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_7() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_8() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_9() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_10() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_11() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_12() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_13() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_14() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_15() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_16() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_17() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_18() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_19() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_20() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_21() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_22() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_23() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_24() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_25() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_26() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_27() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_28() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_29() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsit41MStat_30() As Char
		''' <summary>
		''' Thirty five-character Over fields occupy characters 82 to 231. Over_n starts at 82 + 5 ×
		''' (n − 1), so Over_3 begins at 92 and Over_30 at 227.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_1() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_2() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_3() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_4() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_5() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_6() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_7() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_8() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_9() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_10() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_11() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_12() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_13() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_14() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_15() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_16() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_17() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_18() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_19() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_20() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_21() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_22() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_23() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_24() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_25() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_26() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_27() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_28() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_29() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41Over_30() As Char
		''' <summary>
		''' NotOver_1 to NotOver_30 fill characters 232 to 381 in the same five-character steps. An
		''' entry with a given number sits 150 characters after the Over entry of the same number,
		''' so NotOver_3 begins at 242.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_1() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_2() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_3() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_4() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_5() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_6() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_7() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_8() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_9() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_10() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_11() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_12() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_13() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_14() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_15() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_16() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_17() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_18() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_19() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_20() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_21() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_22() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_23() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_24() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_25() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_26() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_27() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_28() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_29() As Char
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txsit41NotOver_30() As Char
		''' <summary>
		''' TaxBase entries are four characters each and occupy characters 382 to 501. TaxBase_n
		''' starts at 382 + 4 × (n − 1), so TaxBase_30 starts at 498.
		''' </summary>
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_1() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_2() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_3() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_4() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_5() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_6() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_7() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_8() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_9() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_10() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_11() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_12() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_13() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_14() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_15() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_16() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_17() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_18() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_19() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_20() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_21() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_22() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_23() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_24() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_25() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_26() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_27() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_28() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_29() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsit41TaxBase_30() As Char
		''' <summary>
		''' The two-character TaxPct entries close the record at characters 502 to 561, bringing the
		''' total to 562 characters. Any field added after this one lengthens the record and the
		''' text AsString produces.
		''' </summary>
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_1() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_2() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_3() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_4() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_5() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_6() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_7() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_8() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_9() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_10() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_11() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_12() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_13() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_14() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_15() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_16() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_17() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_18() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_19() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_20() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_21() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_22() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_23() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_24() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_25() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_26() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_27() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_28() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_29() As Char
		<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txsit41TaxPct_30() As Char

#End Region

		''' <summary>
		''' Produces the text form of this layout. The bytes come from the marshaller rather than
		''' from the managed fields directly, so the attributes above decide their order and width.
		''' With one byte per character the buffer is 562 bytes long.
		''' </summary>
		Friend Function AsString() As String
			Dim TempBA() As Byte
			Try
				' SizeOf measures the unmanaged size that the marshalling attributes imply. It
				' does not measure the managed size of the structure, which only holds array
				' references.
				Dim TempSize As Integer = Marshal.SizeOf(Me)
				' VB arrays are declared by upper bound, hence the minus one. A size of 562 gives
				' ReDim TempBA(561), which has 562 elements, exactly what Marshal.Copy fills.
				ReDim TempBA(Marshal.SizeOf(Me) - 1)

				' The runtime does not collect memory from AllocHGlobal. The inner Try with
				' Finally therefore frees it whether or not the copy succeeds, and this happens
				' before the outer Catch handles any error.
				Dim ptr As IntPtr = Marshal.AllocHGlobal(TempSize)
				Try
					' StructureToPtr writes each character array inline at its offset in the
					' block, turning the separate fields into one contiguous record.
					Marshal.StructureToPtr(Me, ptr, True)
					' Copies the whole block into managed memory, so the conversion to text below
					' works on a managed buffer after the unmanaged block has been freed.
					Marshal.Copy(ptr, TempBA, 0, TempSize)
				Finally
					Marshal.FreeHGlobal(ptr)
				End Try

				' ByteArrayToString receives the whole buffer, with the header bytes first and
				' TaxPct_30 last, and only after the unmanaged block has been released.
				Return ByteArrayToString(TempBA)
			Catch ex As Exception
				' MsgBox shows a modal dialog, so on failure the call waits for someone to close
				' it before the exception is raised.
				MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				' The new exception carries the original message and stack trace only as text, and
				' the original exception object is not attached as its inner exception. Callers
				' therefore catch ApplicationException and find the class and structure named in
				' its message.
				Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try

		End Function

	End Structure
 End Structure
End Class
