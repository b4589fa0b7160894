Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.IO

Partial Public Class GLDSYS


#Region "Structure REV_CASH"
	Partial Public Structure REV_CASH
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		
		Partial Private Structure HPStruct
			''' <summary>
			''' Field widths here differ from the public fields: RefDist is 2 not 3, RefYear is 2
			''' not 4, and Acctclass is 40 not 50. The trailing offsets count one char per position,
			''' so TransDate fills 91-94 and the whole layout spans 164 positions.
			''' </summary>
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)>  _
			Friend RefDist() As Char	'To Length of 2 Started from 1
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)>  _
			Friend RefYear() As Char	'To Length of 2 Started from 3
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)>  _
			Friend No() As Char	'To Length of 6 Started from 5
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)>  _
			Friend LineNo() As Char	'To Length of 4 Started from 11
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=40)>  _
			Friend Acctclass() As Char	'To Length of 40 Started from 15
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)>  _
			Friend Vendor() As Char	'To Length of 6 Started from 55
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)>  _
			Friend VendorDesc() As Char	'To Length of 30 Started from 61
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)>  _
			Friend TransDate() As Char	'PIC S9(9) COMP
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>  _
			Friend CheckNo() As Char	'To Length of 8 Started from 95
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>  _
			Friend Amount() As Char	'PIC S9(13)V99 COMP-3
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)>  _
			Friend OverrideTrans() As Char	'To Length of 1 Started from 111
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)>  _
			Friend Velposted() As Char	'To Length of 1 Started from 112
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)>  _
			Friend Rc1099Flag() As Char	'To Length of 1 Started from 113
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)>  _
			Friend Filler() As Char	'To Length of 1 Started from 114
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)>  _
			Friend VeAddrNo() As Char	'To Length of 2 Started from 115
			<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=48)>  _
			Friend Rfu() As Char	'To Length of 48 Started from 117
			
			'''''' <summary>
			'''''' Use this function to display data into a string by using any customized format
			'''''' <example> This shows how to use this function.
			'''''' <code>
			'''''' Dim AllUserData, sProd, sCust As String, oProd As PRODDETAILS, oCust As CUSTORDER
			'''''' ' clear customer order structure
			'''''' oCust.InitStructure()
			'''''' ' Load customer order from DB
			'''''' LoadMasterFields(oCust)
			'''''' ' Retrieve customer order as a string for display
			'''''' sCust = "Cust# " & oCust.AsString()
			'''''' </code>
			'''''' </example>
			'''''' <returns>Returns a string from this objects data fields delimited by FieldDelimit</returns>
			Friend Function AsString() As String
				' Any marshaling failure is shown to the user and rethrown as
				' ApplicationException.
				Try
					' Create a new byte array the size of this structure
					Dim Size As Integer = Marshal.SizeOf(Me)
					' Size and bMsg length come from the same Marshal.SizeOf, so the copy fills
					' the array exactly.
					Dim bMsg(Marshal.SizeOf(Me) - 1) As Byte
					' Get a pointer to a new data structure of type HPStruct
					Dim Ptr As IntPtr = Marshal.AllocHGlobal(Size)
					' Copy this ojbect's structure into the new structure of type HPStruct at Ptr
					Try
						Marshal.StructureToPtr(Me, Ptr, True)
						'Copy this new structure into the byte array
						Marshal.Copy(Ptr, bMsg, 0, Size)
						' The unmanaged block is released only after the bytes have been copied out of
						' it.
					Finally
						Marshal.FreeHGlobal(Ptr)
					End Try
					' Convert byte array to a string
					Return ByteArrayToString(bMsg)
				Catch e As Exception
					MsgBox("Error in Internal AsString.  Class>" & "GLDSYS" & " and structure>" & "REV_CASH" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
					' The original exception is not attached as InnerException; only its message
					' and stack trace survive as text.
					Throw New ApplicationException("Error in Internal AsString.  Class>" & "GLDSYS" & " and structure>" & "REV_CASH" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			
			'''''' <summary>
			'''''' Use this function to initialize this object's data fields with data
			'''''' contained in str.  str is delimited by the FieldDelimit character
			'''''' <example> This shows how to use this function.
			'''''' <code>
			'''''' Dim AllUserData, sProd, sCust As String, oProd As PRODDETAILS, oCust As CUSTORDER
			'''''' ' Read in customer order structure which has been delimited
			'''''' 'Read (lvInfile, sCust, AllUserData, RecDelimit, END_OF_STEP, fLvTemp, timeout)
			'''''' ' Initialize customer order with string sCust
			'''''' oCust = oCust.FromString(sCust)
			'''''' ' Retrieve product structure from customer order
			'''''' If oCust.PRODStruct Then
			''''''     ' Read in Inventory file which is also delimited by FieldDelimit
			''''''     'Read (lvInven, AllUserData, AllUserData, RecDelimit, END_OF_STEP, fLvTemp, timeout)
			''''''     ' Initialize product from string
			''''''     oProd = oProd.FromString(AllUserData)
			'''''' End If
			'''''' </code>
			'''''' </example>
			'''''' <returns>Returns this object's fields initialized with data from str</returns>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim Size As Integer = Marshal.SizeOf(Me)
					'Get a pointer to new data for Type HPStruct
					Dim Ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
					'Copy the string data at Ptr copy into this new structure
					Dim NewHPStruct As HPStruct = CType(Marshal.PtrToStructure(Ptr,Me.GetType),HPStruct)
					' PtrToStructure has already copied the data, so freeing Ptr does not affect
					' NewHPStruct.
					Marshal.FreeHGlobal(Ptr)
					Return NewHPStruct
				Catch e As Exception
					MsgBox("Error in Internal FromString.  Class>" & "GLDSYS" & " and structure>" & "REV_CASH" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>" & "GLDSYS" & " and structure>" & "REV_CASH" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function
			
		End Structure
		
		''''''<summary>
		''''Creates a string representation of this structure with the specified format.
		''''</summary>
		''''<param name="DataFormatString">Can be Hostplus or any other valid format.</param>
		''''<returns>Returns a string which can be passed to the FromString() function.</returns>	
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			' Format match ignores case and surrounding blanks. Only QDBI selects the database
			' layout. Any other value, including an empty string, produces the host layout.
			Dim sTemp As String = Trim(UCase(DataFormatString))
			If sTemp = "QDBI" Then
				Try
					With GLDSYS.REV_CASH.sQDBIInt
						' A null field is written as spaces of the field's width. PadRight only
						' adds blanks and never shortens, so an over-long value reaches the
						' converter at its full length.
						If Not RefDist Is Nothing Then
							.RefDist = InflateString(RefDist.PadRight(3), 3,"0",false)
						Else
							.RefDist = InflateString(Space(3), 3,"0",false)
						End If
						If Not RefYear Is Nothing Then
							.RefYear = VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
						Else
							.RefYear = VBStrToQDBIYear(Space(4), "XXXX")
						End If
						If Not No Is Nothing Then
							.No = VarToHPUnsignedNum(No.PadRight(6),6, 0)
						Else
							.No = VarToHPUnsignedNum(Space(6),6, 0)
						End If
						If Not LineNo Is Nothing Then
							.LineNo = VarToHPUnsignedNum(LineNo.PadRight(4),4, 0)
						Else
							.LineNo = VarToHPUnsignedNum(Space(4),4, 0)
						End If
						If Not Acctclass Is Nothing Then
							.Acctclass = VBStrToHPStr(Acctclass.PadRight(50),50)
						Else
							.Acctclass = VBStrToHPStr(Space(50),50)
						End If
						If Not Vendor Is Nothing Then
							.Vendor = VBStrToHPStr(Vendor.PadRight(6),6)
						Else
							.Vendor = VBStrToHPStr(Space(6),6)
						End If
						If Not VendorDesc Is Nothing Then
							.VendorDesc = VBStrToHPStr(VendorDesc.PadRight(30),30)
						Else
							.VendorDesc = VBStrToHPStr(Space(30),30)
						End If
						.TransDate = VBDateToHPUnsignedNum(TransDate)
						If Not CheckNo Is Nothing Then
							.CheckNo = VBStrToHPStr(CheckNo.PadRight(8),8)
						Else
							.CheckNo = VBStrToHPStr(Space(8),8)
						End If
						' Amount is signed, with 13 integer and 2 decimal digits, matching the
						' host COMP-3 picture.
						.Amount = VarToQDBISignedNum(Amount,13,2)
						If Not OverrideTrans Is Nothing Then
							.OverrideTrans = VBStrToHPStr(OverrideTrans.PadRight(1),1)
						Else
							.OverrideTrans = VBStrToHPStr(Space(1),1)
						End If
						If Not Velposted Is Nothing Then
							.Velposted = VBStrToHPStr(Velposted.PadRight(1),1)
						Else
							.Velposted = VBStrToHPStr(Space(1),1)
						End If
						If Not Rc1099Flag Is Nothing Then
							.Rc1099Flag = VBStrToHPStr(Rc1099Flag.PadRight(1),1)
						Else
							.Rc1099Flag = VBStrToHPStr(Space(1),1)
						End If
						If Not Filler Is Nothing Then
							.Filler = VBStrToHPStr(Filler.PadRight(1),1)
						Else
							.Filler = VBStrToHPStr(Space(1),1)
						End If
						If Not VeAddrNo Is Nothing Then
							.VeAddrNo = VBStrToHPStr(VeAddrNo.PadRight(2),2)
						Else
							.VeAddrNo = VBStrToHPStr(Space(2),2)
						End If
						.AuditDate = VBDateToHPUnsignedNum(AuditDate)
						If Not AuditId Is Nothing Then
							.AuditId = VBStrToHPStr(AuditId.PadRight(8),8)
						Else
							.AuditId = VBStrToHPStr(Space(8),8)
						End If
						' AuditTime is written as an 8-digit unsigned number with no decimals.
						.AuditTime = VarToHPUnsignedNum(AuditTime,8, 0)
						Return GLDSYS.REV_CASH.sQDBIInt.AsString
					End With
				Catch e As Exception
					' If the internal AsString fails, its own message box appears first. This
					' handler then shows a second one that wraps the first message text.
					MsgBox("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "REV_CASH" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "REV_CASH" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			Else
				Try
					With GLDSYS.REV_CASH.sHPInt
						If Not RefDist Is Nothing Then
							.RefDist = VBStrToHPStr(RefDist.PadRight(2),2)
						Else
							.RefDist = VBStrToHPStr(Space(2),2)
						End If
						If Not RefYear Is Nothing Then
							.RefYear = VBStrToHPStr(RefYear.PadRight(2),2)
						Else
							.RefYear = VBStrToHPStr(Space(2),2)
						End If
						If Not No Is Nothing Then
							.No = VBStrToHPStr(No.PadRight(6),6)
						Else
							.No = VBStrToHPStr(Space(6),6)
						End If
						If Not LineNo Is Nothing Then
							.LineNo = VBStrToHPStr(LineNo.PadRight(4),4)
						Else
							.LineNo = VBStrToHPStr(Space(4),4)
						End If
						If Not Acctclass Is Nothing Then
							.Acctclass = VBStrToHPStr(Acctclass.PadRight(40),40)
						Else
							.Acctclass = VBStrToHPStr(Space(40),40)
						End If
						If Not Vendor Is Nothing Then
							.Vendor = VBStrToHPStr(Vendor.PadRight(6),6)
						Else
							.Vendor = VBStrToHPStr(Space(6),6)
						End If
						If Not VendorDesc Is Nothing Then
							.VendorDesc = VBStrToHPStr(VendorDesc.PadRight(30),30)
						Else
							.VendorDesc = VBStrToHPStr(Space(30),30)
						End If
						' TransDate goes into a 4-char binary field, S9(9) COMP, not digit text,
						' so the host layout has no readable date characters.
						.TransDate = VBDateToCOMP(TransDate)
						If Not CheckNo Is Nothing Then
							.CheckNo = VBStrToHPStr(CheckNo.PadRight(8),8)
						Else
							.CheckNo = VBStrToHPStr(Space(8),8)
						End If
						' Host amount is 13 integer and 2 decimal digits packed. 15 digits plus a
						' sign nibble make 16 nibbles, which fills the 8 chars of HPStruct.Amount.
						' For example, 1234.56 packs as the digits 000000000123456 followed by the
						' sign.
						.Amount = VarToCOMP3(Amount,13,2)
						If Not OverrideTrans Is Nothing Then
							.OverrideTrans = VBStrToHPStr(OverrideTrans.PadRight(1),1)
						Else
							.OverrideTrans = VBStrToHPStr(Space(1),1)
						End If
						If Not Velposted Is Nothing Then
							.Velposted = VBStrToHPStr(Velposted.PadRight(1),1)
						Else
							.Velposted = VBStrToHPStr(Space(1),1)
						End If
						If Not Rc1099Flag Is Nothing Then
							.Rc1099Flag = VBStrToHPStr(Rc1099Flag.PadRight(1),1)
						Else
							.Rc1099Flag = VBStrToHPStr(Space(1),1)
						End If
						If Not Filler Is Nothing Then
							.Filler = VBStrToHPStr(Filler.PadRight(1),1)
						Else
							.Filler = VBStrToHPStr(Space(1),1)
						End If
						If Not VeAddrNo Is Nothing Then
							.VeAddrNo = VBStrToHPStr(VeAddrNo.PadRight(2),2)
						Else
							.VeAddrNo = VBStrToHPStr(Space(2),2)
						End If
						If Not Rfu Is Nothing Then
							.Rfu = VBStrToHPStr(Rfu.PadRight(48),48)
						Else
							.Rfu = VBStrToHPStr(Space(48),48)
						End If
						Return GLDSYS.REV_CASH.sHPInt.AsString
					End With
				Catch e As Exception
					MsgBox("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "REV_CASH" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "REV_CASH" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End If
		End Function
		''''''<summary>
		''''Initializes this object from str in the specified format.
		''''</summary>
		''''<param name="DataFormatString">Can be Hostplus or any other valid format.</param>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As REV_CASH
			Try
				' A fresh value is built and returned, and Me is not modified. Callers must use
				' the return value.
				Dim REV_CASHOut As New REV_CASH
				' Uses the same format rule as AsString, so a string must be read back with the
				' format that wrote it.
				Dim sTemp As String = Trim(UCase(DataFormatString))
				If sTemp = "QDBI" Then
					sQDBIInt = sQDBIInt.FromString(str)
					' RefDist is written as 3 chars through InflateString but read back through
					' DeflateString with width 2.
					REV_CASHOut.RefDist = DeflateString(New String(sQDBIInt.RefDist), 2,"0",true)
					' Year pattern is "XX" here but "XXXX" when writing, so the written and read
					' year forms are not the same width.
					REV_CASHOut.RefYear = QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
					' No and LineNo come back as the string form of the parsed number, which need
					' not match the original text.
					REV_CASHOut.No = CStr(HPUnsignedNumToVar(New String(sQDBIInt.No),0))
					REV_CASHOut.LineNo = CStr(HPUnsignedNumToVar(New String(sQDBIInt.LineNo),0))
					REV_CASHOut.Acctclass = HPStrToVBStr(New String(sQDBIInt.Acctclass))
					REV_CASHOut.Vendor = HPStrToVBStr(New String(sQDBIInt.Vendor))
					REV_CASHOut.VendorDesc = HPStrToVBStr(New String(sQDBIInt.VendorDesc))
					REV_CASHOut.TransDate = HPUnsignedNumToVBDate(New String(sQDBIInt.TransDate))
					REV_CASHOut.CheckNo = HPStrToVBStr(New String(sQDBIInt.CheckNo))
					REV_CASHOut.Amount = QDBISignedNumToVar(New String(sQDBIInt.Amount),2)
					REV_CASHOut.OverrideTrans = HPStrToVBStr(New String(sQDBIInt.OverrideTrans))
					REV_CASHOut.Velposted = HPStrToVBStr(New String(sQDBIInt.Velposted))
					REV_CASHOut.Rc1099Flag = HPStrToVBStr(New String(sQDBIInt.Rc1099Flag))
					REV_CASHOut.Filler = HPStrToVBStr(New String(sQDBIInt.Filler))
					REV_CASHOut.VeAddrNo = HPStrToVBStr(New String(sQDBIInt.VeAddrNo))
					REV_CASHOut.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
					REV_CASHOut.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
					REV_CASHOut.AuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime),0))
				Else
					' The parsed host record is kept in the shared buffer until the next call
					' overwrites it.
					sHPInt = sHPInt.FromString(str)
					REV_CASHOut.RefDist = HPStrToVBStr(New String(sHPInt.RefDist))
					REV_CASHOut.RefYear = HPStrToVBStr(New String(sHPInt.RefYear))
					REV_CASHOut.No = HPStrToVBStr(New String(sHPInt.No))
					REV_CASHOut.LineNo = HPStrToVBStr(New String(sHPInt.LineNo))
					REV_CASHOut.Acctclass = HPStrToVBStr(New String(sHPInt.Acctclass))
					REV_CASHOut.Vendor = HPStrToVBStr(New String(sHPInt.Vendor))
					REV_CASHOut.VendorDesc = HPStrToVBStr(New String(sHPInt.VendorDesc))
					REV_CASHOut.TransDate = COMPToVBDate(New String(sHPInt.TransDate))
					REV_CASHOut.CheckNo = HPStrToVBStr(New String(sHPInt.CheckNo))
					REV_CASHOut.Amount = COMP3ToVar(New String(sHPInt.Amount),13,2)
					REV_CASHOut.OverrideTrans = HPStrToVBStr(New String(sHPInt.OverrideTrans))
					REV_CASHOut.Velposted = HPStrToVBStr(New String(sHPInt.Velposted))
					REV_CASHOut.Rc1099Flag = HPStrToVBStr(New String(sHPInt.Rc1099Flag))
					REV_CASHOut.Filler = HPStrToVBStr(New String(sHPInt.Filler))
					REV_CASHOut.VeAddrNo = HPStrToVBStr(New String(sHPInt.VeAddrNo))
					REV_CASHOut.Rfu = HPStrToVBStr(New String(sHPInt.Rfu))
				End If
				' Each layout round-trips only part of the record. Host text has no audit fields,
				' so AuditDate, AuditId and AuditTime keep their New REV_CASH defaults. QDBI
				' reading never sets Rfu, so it stays Nothing.
				Return REV_CASHOut
			Catch e As Exception
				MsgBox("Error in Public FromString.  Class>" & "GLDSYS" & " and structure>" & "REV_CASH" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
				Throw New ApplicationException("Error in Public FromString.  Class>" & "GLDSYS" & " and structure>" & "REV_CASH" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
			End Try
		End Function
		'''Converts this Object to a String with the given format specified by DataFormatString
		Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
			' obj is not read. The result always comes from Me's fields.
			Return Me.AsString(DataFormatString)
		End Function
		'''Initializes this object from str with the given format specified by DataFormatString
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
			' Returns a new REV_CASH; the receiving instance stays unchanged.
			Return Me.FromString(str, DataFormatString)
		End Function
	End Structure
#End Region
	
End Class
