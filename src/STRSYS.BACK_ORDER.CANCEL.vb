' Converts fixed-width text records to and from BACK_ORDER values in two byte layouts, HP (158
' characters) and QDBI (129 characters), and declares the fields and constructor of the CANCEL
' record. FromString picks the layout from a format name and marshals the text through unmanaged
' memory into the matching nested structure. It then turns each character field into a public
' BACK_ORDER field with a QSSHPNET helper. The nested structures can also write themselves back
' out as one-character-per-byte strings through AsString. StringToObject and ObjectToString expose
' this pair through IMasterfileRetriever, and failures in the parsing helpers show a message box
' before being rethrown as ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS

	Partial Public Structure BACK_ORDER
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' Builds a new record from one line of text. The format name is compared after Trim and
		''' UCase, so " qdbi " becomes "QDBI" and selects the QDBI layout. Any other name falls
		''' through to the HP layout.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As BACK_ORDER
			Try
				Dim rec As New BACK_ORDER(Nothing)
				Dim formatType As String = Trim(UCase(DataFormatString))
				If formatType = "QDBI" Then
					' The parsed layout is stored back into the shared sQDBIInt field, so it holds
					' the last record parsed until the next call. Every assignment below reads
					' from that field.
					sQDBIInt = sQDBIInt.FromString(str)
					' The QDBI layout has only one RefDiNo, RefWhNo and RefYrNo, so the same three
					' source fields fill the Ref, Ref1, plain and Sk groups below, and SoNo also
					' fills SoNo1. Zero and Rfu are not set on this path and keep whatever the
					' constructor gave rec.
					rec.RefDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
					rec.RefWhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefWhNo))
					rec.RefYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
					rec.SoNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SoNo))
					rec.RefDiNo1 = QSSHPNET.DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
					rec.RefWhNo1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefWhNo))
					rec.RefYrNo1 = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
					rec.SoNo1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SoNo))
					rec.LineNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LineNo))
					rec.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
					rec.WhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefWhNo))
					rec.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
					rec.SkDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
					rec.SkWhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefWhNo))
					rec.SkYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
					rec.SkNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SkNo))
					' QDBI amounts are 12 characters wide and read with QDBISignedNumToVar and an
					' argument of 2. The HP branch reads 6-character amounts with
					' HPUnsignedNumToVar and 0, so the two paths do not share number handling.
					rec.OrderAmt = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OrderAmt), 2))
					rec.OrderRcv = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OrderRcv), 2))
					rec.Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
					rec.Kind = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Kind))
					' QDBI dates are 8-character fields read with HPUnsignedNumToVBDate. The HP
					' branch reads 4-character fields with COMPToVBDate.
					rec.DateStamp = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
					rec.DateAdded = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateAdded))
					rec.DateChged = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateChged))
					rec.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdAdd))
					rec.OprIdChg = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdChg))
					' CInt throws OverflowException if the value is outside the Integer range, and
					' the Catch below then reports and rethrows it.
					rec.TimeStamp = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TimeStamp), 0))
				Else
					' In the HP layout every public field, including Zero and Rfu, has its own
					' source field, so nothing is copied between groups here.
					sHPInt = sHPInt.FromString(str)
					rec.RefDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDiNo))
					rec.RefWhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefWhNo))
					rec.RefYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYrNo))
					rec.SoNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SoNo))
					rec.Zero = QSSHPNET.HPStrToVBStr(New String(sHPInt.Zero))
					rec.RefDiNo1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDiNo1))
					rec.RefWhNo1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefWhNo1))
					rec.RefYrNo1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYrNo1))
					rec.SoNo1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.SoNo1))
					rec.LineNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.LineNo))
					rec.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
					rec.WhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.WhNo))
					rec.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
					rec.SkDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkDiNo))
					rec.SkWhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkWhNo))
					rec.SkYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkYrNo))
					rec.SkNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkNo))
					rec.OrderAmt = CDbl(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.OrderAmt), 0))
					rec.OrderRcv = CDbl(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.OrderRcv), 0))
					rec.Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
					rec.Kind = QSSHPNET.HPStrToVBStr(New String(sHPInt.Kind))
					rec.DateStamp = QSSHPNET.COMPToVBDate(New String(sHPInt.DateStamp))
					rec.DateAdded = QSSHPNET.COMPToVBDate(New String(sHPInt.DateAdded))
					rec.DateChged = QSSHPNET.COMPToVBDate(New String(sHPInt.DateChged))
					rec.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdAdd))
					rec.OprIdChg = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdChg))
					rec.TimeStamp = CInt(QSSHPNET.COMPToVar(New String(sHPInt.TimeStamp), 0))
					rec.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
				End If
				' Only rec and the shared parse buffer change. The public fields of the instance
				' this method was called on are left as they were.
				Return rec
			Catch ex As Exception
				' MsgBox blocks until the user dismisses it, and only then is the
				' ApplicationException thrown, carrying the same message and stack trace text.
				MsgBox("Error in Public FromString.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' Serializes this instance, not obj, by handing the format name to AsString.
		''' </summary>
		Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
			Return AsString(DataFormatString)
		End Function

		''' <summary>
		''' Returns a new BACK_ORDER boxed as the interface. The instance this is called on only
		''' supplies the method.
		''' </summary>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			Return FromString(str, DataFormatString)
		End Function

		''' <summary>
		''' HP record layout. Each Char array is marshaled in line as SizeConst single-byte ANSI
		''' characters, in declaration order, for 158 bytes in all. For example, SoNo sits at
		''' offsets 6-11, OrderAmt at 50-55, Desc at 62-91 and Rfu at 118-157. Reordering or
		''' resizing a field shifts every later offset.
		''' </summary>
		Private Structure HPStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend RefDiNo() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend RefWhNo() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend RefYrNo() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
			Friend SoNo() As Char '6
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
			Friend Zero() As Char '4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend RefDiNo1() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend RefWhNo1() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend RefYrNo1() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
			Friend SoNo1() As Char '6
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
			Friend LineNo() As Char '4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend DiNo() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend WhNo() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend YrNo() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend SkDiNo() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend SkWhNo() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend SkYrNo() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
			Friend SkNo() As Char '6
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
			Friend OrderAmt() As Char '6
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
			Friend OrderRcv() As Char '6
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
			Friend Desc() As Char '30
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend Kind() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
			Friend DateStamp() As Char '4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
			Friend DateAdded() As Char '4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
			Friend DateChged() As Char '4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
			Friend OprIdAdd() As Char '4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
			Friend OprIdChg() As Char '4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
			Friend TimeStamp() As Char '4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
			Friend Rfu() As Char '40
			''' <summary>
			''' Copies the marshaled bytes of this structure into a 158-byte array through a
			''' temporary unmanaged block, which the Finally frees even if the copy fails, then
			''' turns the bytes into a string.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim arr(Marshal.SizeOf(Me) - 1) As Byte
					Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
					Try
						Marshal.StructureToPtr(Me, ptr, True)
						Marshal.Copy(ptr, arr, 0, size)
					Finally
						Marshal.FreeHGlobal(ptr)
					End Try
					Return ByteArrayToString(arr)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' Returns a new HPStruct read from str. Me supplies only the size and the type. A
			''' string longer than 158 characters is accepted, but only its first 158 bytes are read
			''' into fields.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim myStructSize As Integer = Marshal.SizeOf(Me)
					' A shorter str is padded with spaces to Marshal.SizeOf(Me) characters, 158
					' here, because PtrToStructure reads that many bytes and the ANSI copy is only
					' as long as the string plus 1 byte.
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myStructSize)))
					Dim myStruct As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
					Marshal.FreeHGlobal(ptr)
					Return myStruct
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					Dim size As Integer = Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then
						' The Space(1) result is narrowed to its single character, so a Nothing
						' array gives a string of 158 spaces, one full blank record.
						Return New String(Space(1), size)
					End If
					Dim sBuilder As New StringBuilder
					For Each byteItem As Byte In byteArray
						' Chr maps each byte through the ANSI code page, so the string has exactly
						' one character per byte, and its length equals the array length.
						sBuilder.Append(Chr(byteItem))
					Next
					Return sBuilder.ToString
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' UnicodeEncoding writes UTF-16, two bytes per character, so "AB" becomes 4 bytes.
			''' This is not the inverse of ByteArrayToString, which maps one byte to one character.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As New System.Text.UnicodeEncoding
					Return encoding.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
		End Structure

		''' <summary>
		''' QDBI record layout, 129 bytes. Widths come from SizeConst, while the trailing numbers
		''' keep the HP widths, so RefDiNo is 3 wide and each date is 8. Offsets run RefDiNo 0-2,
		''' OrderAmt 25-36, DateStamp 81-88 and TimeStamp 121-128. It has no Zero, Ref*1, DiNo,
		''' WhNo, YrNo, OrderRcv-independent Sk reference group or Rfu field.
		''' </summary>
		Private Structure QDBIStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
			Friend RefDiNo() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend RefWhNo() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
			Friend RefYrNo() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
			Friend SoNo() As Char '6
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
			Friend LineNo() As Char '4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
			Friend SkNo() As Char '6
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
			Friend OrderAmt() As Char '6
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
			Friend OrderRcv() As Char '6
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
			Friend Desc() As Char '30
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
			Friend Kind() As Char '2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
			Friend DateStamp() As Char '4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
			Friend DateAdded() As Char '4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
			Friend DateChged() As Char '4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
			Friend OprIdAdd() As Char '4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
			Friend OprIdChg() As Char '4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
			Friend TimeStamp() As Char '4
			''' <summary>
			''' Same byte copy as the HP version, producing a 129-character string.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim size As Integer = Marshal.SizeOf(Me)
					Dim arr(Marshal.SizeOf(Me) - 1) As Byte
					Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
					Try
						Marshal.StructureToPtr(Me, ptr, True)
						Marshal.Copy(ptr, arr, 0, size)
					Finally
						Marshal.FreeHGlobal(ptr)
					End Try
					Return ByteArrayToString(arr)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' Returns a new QDBIStruct. Only the first 129 bytes of a longer str are used.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim myStructSize As Integer = Marshal.SizeOf(Me)
					' Same rule for the QDBI layout: a shorter str is padded to 129 characters.
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myStructSize)))
					Dim myStruct As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
					Marshal.FreeHGlobal(ptr)
					Return myStruct
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					Dim size As Integer = Marshal.SizeOf(sQDBIInt)
					If byteArray Is Nothing Then
						' A Nothing array gives 129 spaces, the width of the QDBI layout.
						Return New String(Space(1), size)
					End If
					Dim sBuilder As New StringBuilder
					For Each byteItem As Byte In byteArray
						sBuilder.Append(Chr(byteItem))
					Next
					Return sBuilder.ToString
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As New System.Text.UnicodeEncoding
					Return encoding.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>BACK_ORDER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
		End Structure

	End Structure

	Partial Public Structure CANCEL
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		''' <summary>
		''' Free slot for the caller. The one-argument constructor sets it to a new Object, and a
		''' default-initialized CANCEL leaves it as Nothing.
		''' </summary>
		Public Tag As Object
		''' <summary>
		''' Private dictionary that exists only when the value was built with New(String). Otherwise
		''' it is Nothing.
		''' </summary>
		Dim ExtraData As Dictionary(Of String, Object)
		Dim IsDirty As Boolean
		Public RefDiNo As String '2
		Public RefWhNo As String '2
		Public RefYrNo As String '2
		Public IsNo As String '6
		Public Zero As String '4
		Public RefDiNo1 As String '2
		Public RefWhNo1 As String '2
		Public RefYrNo1 As String '2
		Public IsNo1 As String '6
		Public LineNo As String '4
		Public DiNo As String '2
		Public WhNo As String '2
		Public YrNo As String '2
		Public SkDiNo As String '2
		Public SkWhNo As String '2
		Public SkYrNo As String '2
		Public SkNo As String '6
		Public SiDist As String '4
		Public SiteNo As String '2
		Public OrderAmt As Double '6
		Public UnitPrice As Double '6
		Public Acctclass As String '1
		Public Surcharge As Double '6
		Public DateStamp As Date '2
		Public DateAdded As Date '2
		Public OprIdAdd As String '4
		Public TimeStamp As Integer '4    (position 253)
		Public Rfu As String '39        40
		''' <summary>
		''' Shared parse buffers, so one instance of each layout serves every CANCEL value.
		''' </summary>
		Private Shared sHPInt As New HPStruct
		Private Shared sQDBIInt As New QDBIStruct

		''' <summary>
		''' The argument is never read. A structure cannot declare a parameterless Sub New, so this
		''' parameter is what lets it have a constructor at all. Values made with Nothing-free
		''' default initialization skip it, and their Tag and ExtraData stay Nothing.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
		End Sub

	End Structure

End Class
