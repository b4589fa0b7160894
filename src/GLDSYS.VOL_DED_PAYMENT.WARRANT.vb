#Region "Usings"
Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.QSSNETBase
Imports LorroZo.QSSNETShared
#End Region

Partial Public Class GLDSYS 
	Partial Public Structure VOL_DED_PAYMENT
		Implements IMasterfileRetriever

#Region "Private Structures"
		''' <summary>
		''' Pack 1 leaves no padding, so each field starts right after the one before. The
		''' structure sets no CharSet, so it defaults to Ansi and every Char marshals as one
		''' byte. Offsets run DiGl 0-1, No 2-7, DatePaid 8-11, WrNo 12-19, DiNoRef 20-21, VdNo
		''' 22-25, Acctclass 26-65, Amount 66-73, PdYy 74-75, PdMm 76-77, PdCycle 78-79,
		''' AuditDate 80-83, AuditId 84-87 and AuditTime 88-91, for a 92-byte record.
		''' </summary>
		<StructLayout(LayoutKind.Sequential, pack:=1)>
		Private	Structure	HPStruct
			''' <summary>
			''' Field order and each sizeconst together define the record layout. Changing
			''' either one moves every later field and changes the record size.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=2 )> Friend DiGl() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=6 )> Friend No() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=4 )> Friend DatePaid() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=8 )> Friend WrNo() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=2 )> Friend DiNoRef() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=4 )> Friend VdNo() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=40 )> Friend Acctclass() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=8 )> Friend Amount() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=2 )> Friend PdYy() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=2 )> Friend PdMm() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=2 )> Friend PdCycle() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=4 )> Friend AuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=4 )> Friend AuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=4 )> Friend AuditTime() As Char

			''' <summary>
			''' Retrieves the structure as a string.
			''' </summary>
			''' <returns>String</returns>
			Friend Function AsString() As String
				Try
					Dim iObjSize As Integer = Marshal.SizeOf(me)
			        Dim byteArray(Marshal.SizeOf(me)-1) As Byte
			        Dim Ptr As IntPtr = Marshal.AllocHGlobal(iObjSize)

			        ' The structure has to be copied into unmanaged memory before its bytes
			        ' can be copied out. The block is freed after Marshal.Copy has read it, or
			        ' when either call throws.
			        Try
				        Marshal.StructureToPtr(Me, Ptr, True)
				        Marshal.Copy(Ptr, byteArray, 0, iObjSize)
			        Finally
				        Marshal.FreeHGlobal(Ptr)
			        End Try
			        return ByteArrayToString(byteArray)
				catch ex as Exception
					' MsgBox is modal, so the exception is thrown only after the user closes
					' the dialog. The rethrown ApplicationException carries the original
					' message and stack trace only as text.
					MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					throw new ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Populate the structure from a string. (Does not change the structures variables, but returns a new structure.  So
			'''	you must assign the results to what ever structure you want to populate.
			''' </summary>
			''' <param name="str">String to populate structure from</param>
			''' <returns>structure</returns>
			friend Function FromString(str as String) As HPStruct
				Try
			        Dim iObjSize As Integer = Marshal.SizeOf(me)
			        ' StringToHGlobalAnsi writes one byte per character plus a terminating
			        ' null. PtrToStructure then reads 92 bytes, so a shorter str is first padded
			        ' with spaces to the 92 characters of a full MPE record.
			        Dim Ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))

					' PtrToStructure builds a new structure with its own char arrays. That is
					' why Ptr can be freed on the next lines without affecting the returned
					' value.
					Dim structObj As Object = Marshal.PtrToStructure(Ptr, Me.GetType())
					Dim returnStruct As HPStruct = If(IsNothing(structObj), New HPStruct, CType(structObj, HPStruct))
			        Marshal.FreeHGlobal(Ptr)
			        Return returnStruct
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Converts a byte array to a string
			''' </summary>
			''' <returns>String</returns>
			Private Shared Function ByteArrayToString(byteArray() As Byte) As String
				Try
					' wsize is used only when byteArray is Nothing. In that case the result is
					' 92 spaces, the size of an MPE record.
					Dim wsize As Integer = Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then
						Return New String(Chr(32),wsize)
					Else
						Dim S As String = ""
						For Each b As Byte In byteArray
							' Chr maps each byte to exactly one character, so the string
							' length equals the structure size. Bytes above 127 go through the
							' current code page.
							S += Chr(b).ToString
						Next
						Return S
					End If
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Converts a string to a byte array
			''' </summary>
			''' <returns>Byte()</returns>
			Private Shared Function StringToByteArray(str As String) As Byte()
				Try
					Dim encoding As New System.Text.UnicodeEncoding()
			        Return encoding.GetBytes(str)
				Catch ex as Exception
					MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw new ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
		End Structure

		''' <summary>
		''' This is the QDBI layout of the same fourteen fields, also packed at one byte per
		''' character. Offsets run DiGl 0-2, No 3-8, DatePaid 9-16, WrNo 17-24, DiNoRef 25-27,
		''' VdNo 28-31, Acctclass 32-81, Amount 82-97, PdYy 98-99, PdMm 100-101, PdCycle
		''' 102-103, AuditDate 104-111, AuditId 112-119 and AuditTime 120-127, for 128 bytes.
		''' </summary>
		<StructLayout(LayoutKind.Sequential, pack:=1)>
		Private	Structure	QDBIStruct
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=3 )> Friend DiGl() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=6 )> Friend No() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=8 )> Friend DatePaid() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=8 )> Friend WrNo() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=3 )> Friend DiNoRef() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=4 )> Friend VdNo() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=50 )> Friend Acctclass() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=16 )> Friend Amount() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=2 )> Friend PdYy() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=2 )> Friend PdMm() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=2 )> Friend PdCycle() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=8 )> Friend AuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=8 )> Friend AuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray,  sizeconst:=8 )> Friend AuditTime() As Char

			''' <summary>
			''' Retrieves the structure as a string.
			''' </summary>
			''' <returns>String</returns>
			Friend Function AsString() As String
				Try
					Dim iObjSize As Integer = Marshal.SizeOf(me)
			        Dim byteArray(Marshal.SizeOf(me) - 1) As Byte
			        Dim Ptr As IntPtr = Marshal.AllocHGlobal(iObjSize)

			        Try
				        Marshal.StructureToPtr(Me, Ptr, True)
				        Marshal.Copy(Ptr, byteArray, 0, iObjSize)
			        Finally
				        Marshal.FreeHGlobal(Ptr)
			        End Try
			        return ByteArrayToString(byteArray)
				catch ex as Exception
					MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					throw new ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Populate the structure from a string. (Does not change the structures variables, but returns a new structure.  So
			'''	you must assign the results to what ever structure you want to populate.
			''' </summary>
			''' <param name="str">String to populate structure from</param>
			''' <returns>structure</returns>
			friend Function FromString(str as String) As QDBIStruct
				Try
			        Dim iObjSize As Integer = Marshal.SizeOf(me)
			        ' PtrToStructure reads 128 bytes here, so a shorter str is first padded with
			        ' spaces to the 128 characters of a full QDBI record.
			        Dim Ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))

					Dim structObj As Object = Marshal.PtrToStructure(Ptr, Me.GetType())
					Dim returnStruct As QDBIStruct = If(IsNothing(structObj), New QDBIStruct, CType(structObj, QDBIStruct))
			        Marshal.FreeHGlobal(Ptr)
			        Return returnStruct
				Catch ex As Exception
					' Errors from the QDBI structure report VOL_DED_PAYMENT as the structure
					' name, the same text the MPE structure uses.
					MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Converts a byte array to a string
			''' </summary>
			''' <returns>String</returns>
			Private Shared Function ByteArrayToString(byteArray() As Byte) As String
				Try
					Dim wsize As Integer = Marshal.SizeOf(sQDBIInt)
					If byteArray Is Nothing Then
						Return New String(Chr(32), wsize)
					Else
						Dim S As String = ""
						For Each b As Byte In byteArray
							S += Chr(b).ToString
						Next
						Return S
					End If
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Converts a string to a byte array
			''' </summary>
			''' <returns>Byte()</returns>
			Private Shared Function StringToByteArray(str As String) As Byte()
				Try
					Dim encoding As New System.Text.UnicodeEncoding()
			        Return encoding.GetBytes(str)
				Catch ex as Exception
					MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw new ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
		End Structure

#End Region
#Region "Public Structure Declaration"
#End Region

#Region "Private Class Data"
#End Region

#Region "Main Class Methods"
		''' <summary>
		''' Populate record from string using the specified data format string.
		''' </summary>
		''' <param name="str">String to populate array from</param>
		''' <returns>Structure</returns>
		''' <remarks>Valid format strings are: "MPE" and "QDBI"</remarks>
		Public	Function FromString(str as String, DataFormatString as String) As VOL_DED_PAYMENT
			' Only "QDBI" selects the QDBI layout. The check is case-insensitive and ignores
			' surrounding spaces. Every other value, including "MPE" and an empty string, is
			' parsed as MPE.
			Try
				Dim rtn as VOL_DED_PAYMENT = New VOL_DED_PAYMENT(Nothing)
				Select Case Trim(UCase(DataFormatString))
					Case "QDBI"
						' The instance call reads no field of sQDBIInt, only its type. Its
						' result then replaces the shared copy.
						sQDBIInt = sQDBIInt.FromString(str)
						' DiGl and DiNoRef are 3 characters in QDBI but 2 in MPE, and only the
						' QDBI branch passes them through DeflateString with width 2.
						rtn.DiGl = QSSHPNET.DeflateString(new String(sQDBIInt.DiGl), 2,"0", True)
						rtn.No = QSSHPNET.HPStrToVBStr(new String(sQDBIInt.No))
						rtn.DatePaid = QSSHPNET.HPUnsignedNumToVBDate(new String(sQDBIInt.DatePaid))
						rtn.WrNo = QSSHPNET.HPStrToVBStr(new String(sQDBIInt.WrNo))
						rtn.DiNoRef = QSSHPNET.DeflateString(new String(sQDBIInt.DiNoRef), 2,"0", True)
						rtn.VdNo = QSSHPNET.HPStrToVBStr(new String(sQDBIInt.VdNo))
						rtn.Acctclass = QSSHPNET.HPStrToVBStr(new String(sQDBIInt.Acctclass))
						rtn.Amount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(new String(sQDBIInt.Amount), 2))
						rtn.PdYy = QSSHPNET.HPStrToVBStr(new String(sQDBIInt.PdYy))
						rtn.PdMm = QSSHPNET.HPStrToVBStr(new String(sQDBIInt.PdMm))
						rtn.PdCycle = QSSHPNET.HPStrToVBStr(new String(sQDBIInt.PdCycle))
						rtn.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(new String(sQDBIInt.AuditDate))
						rtn.AuditId = QSSHPNET.HPStrToVBStr(new String(sQDBIInt.AuditId))
						' CType to Int32 throws OverflowException if the decoded value is
						' outside the Int32 range. The catch below turns that into an
						' ApplicationException.
						rtn.AuditTime = CType(QSSHPNET.HPUnsignedNumToVar(new String(sQDBIInt.AuditTime), 0), Int32)
					Case Else
						sHPInt = sHPInt.FromString(str)
						rtn.DiGl = QSSHPNET.HPStrToVBStr(new String(sHPInt.DiGl))
						rtn.No = QSSHPNET.HPStrToVBStr(new String(sHPInt.No))
						' In MPE, DatePaid and AuditDate are 4-byte fields decoded with
						' COMPToVBDate. In QDBI the same dates are 8 characters decoded with
						' HPUnsignedNumToVBDate.
						rtn.DatePaid = QSSHPNET.COMPToVBDate(new String(sHPInt.DatePaid))
						rtn.WrNo = QSSHPNET.HPStrToVBStr(new String(sHPInt.WrNo))
						rtn.DiNoRef = QSSHPNET.HPStrToVBStr(new String(sHPInt.DiNoRef))
						rtn.VdNo = QSSHPNET.HPStrToVBStr(new String(sHPInt.VdNo))
						rtn.Acctclass = QSSHPNET.HPStrToVBStr(new String(sHPInt.Acctclass))
						rtn.Amount = CType(QSSHPNET.COMP3ToVar(new String(sHPInt.Amount), 13, 2), Double)
						rtn.PdYy = QSSHPNET.HPStrToVBStr(new String(sHPInt.PdYy))
						rtn.PdMm = QSSHPNET.HPStrToVBStr(new String(sHPInt.PdMm))
						rtn.PdCycle = QSSHPNET.HPStrToVBStr(new String(sHPInt.PdCycle))
						rtn.AuditDate = QSSHPNET.COMPToVBDate(new String(sHPInt.AuditDate))
						rtn.AuditId = QSSHPNET.HPStrToVBStr(new String(sHPInt.AuditId))
						rtn.AuditTime = CType(QSSHPNET.COMPToVar(new String(sHPInt.AuditTime), 0), Int32)
				End Select
				Return rtn
			Catch Ex As Exception
				' If the inner structure's FromString fails, it has already shown its own
				' dialog. This catch then shows a second dialog whose message wraps the first
				' one's text.
				MsgBox("Error in Public FromString.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
				Throw new ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' Populate string from the data in the given Object and using the specified data format string.
		''' </summary>
		''' <param name="obj">Obj to populate string from</param>
		''' <param name="DataFormatString">String containing the format of the string.  Currently only MPE format supported.</param>
		''' <returns>Populated string</returns>
		Public		Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, dataformatstring As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
			' obj is not read. The string is built from this instance, and the format is
			' passed on unchanged.
			Return AsString(DataFormatString)
		End Function

		''' <summary>
		''' Populate object from string.
		''' </summary>
		''' <param name="str">String to populate object from</param>
		''' <param name="DataFormatString">String containing the format of the string ("MPE" or "QDBI").</param>
		''' <returns>object that is populated.</returns>
		Public		Function StringToObject(str As String, dataformatstring As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
   			' The structure is boxed when returned as the interface. Changes made through the
   			' returned reference do not reach any other copy.
   			Return FromString(str, dataformatstring)
		End Function


#End Region

	End Structure

	Partial Public Structure WARRANT
		Implements IMasterfileRetriever

#Region "Public class Variables (move to structure before converting)"
		''' <summary>
		''' Tag and ExtraData are set only by the Sub New(dummy) constructor. A WARRANT created
		''' with New WARRANT or as a default value leaves both as Nothing, and IsDirty starts
		''' False.
		''' </summary>
		Public Tag As Object
		Public ExtraData as System.Collections.Generic.Dictionary(Of String, Object)
		Public	IsDirty	as Boolean
#End Region

#Region "Public Structure Declaration"
		''' <summary>The variable takes the name and coding of the first field in the Homepord record format.</summary>
		Public	No as System.String
			''' <summary>The variable takes the name and coding of the second field in the Homepord record format.</summary>
		Public	DiNo as System.String
			''' <summary>The variable takes the name and coding of the third field in the Homepord record format.</summary>
		Public	YrNo as System.String
			''' <summary>The variable takes the name and coding of the 4th field in the Homepord record format.</summary>
		Public	DatePaid as System.DateTime
			''' <summary>The variable takes the name and coding of the 5th field in the Homepord record format.</summary>
		Public	Status as System.String
			''' <summary>The variable takes the name and coding of the 6th field in the Homepord record format.</summary>
		Public	Flag as System.String
			''' <summary>The variable takes the name and coding of the 7th field in the Homepord record format.</summary>
		Public	DateStamp as System.DateTime
			''' <summary>The variable takes the name and coding of the 8th field in the Homepord record format.</summary>
		Public	VeNo as System.String
			''' <summary>The variable takes the name and coding of the 9th field in the Homepord record format.</summary>
		Public	Ssn as System.String
			''' <summary>The variable takes the name and coding of the 10th field in the Homepord record format.</summary>
		Public	Name as System.String
			''' <summary>The variable takes the name and coding of the 11th field in the Homepord record format.</summary>
		Public	Amount as System.Double
			''' <summary>The variable takes the name and coding of the 12th field in the Homepord record format.</summary>
		Public	Desc as System.String
			''' <summary>The variable takes the name and coding of the 13th field in the Homepord record format.</summary>
		Public	AuditDate as System.DateTime
			''' <summary>The variable takes the name and coding of the 14th field in the Homepord record format.</summary>
		Public	AuditId as System.String
			''' <summary>The variable takes the name and coding of the 15th field in the Homepord record format.</summary>
		Public	AuditTime as System.Int32
			''' <summary>The variable takes the name and coding of the 16th field in the Homepord record format.</summary>
		Public	ReissueNo as System.String
			''' <summary>The variable takes the name and coding of the 17th field in the Homepord record format.</summary>
		Public	ProcessDate as System.DateTime
			''' <summary>The variable takes the name and coding of the 18th field in the Homepord record format.</summary>
		Public	ProcessId as System.String
			''' <summary>The variable takes the name and coding of the 19th field in the Homepord record format.</summary>
		Public	ProcessTime as System.Int32
			''' <summary>The variable takes the name and coding of the 20th field in the Homepord record format.</summary>
		Public	RefType as System.String
			''' <summary>The variable takes the name and coding of the 21th field in the Homepord record format.</summary>
		Public	RefDi as System.String
			''' <summary>The variable takes the name and coding of the 22th field in the Homepord record format.</summary>
		Public	RefYr as System.String
			''' <summary>The variable takes the name and coding of the 23th field in the Homepord record format.</summary>
		Public	RefNo as System.String
#End Region

#Region "Private Class Data"
		Private Shared sHPInt As HPStruct = New HPStruct
		Private Shared sQDBIInt as QDBIStruct = new QDBIStruct
#End Region

#Region "Constructors"
		''' <summary>
		''' Instantiates object of type 'WARRANT'
		''' </summary>
		''' <param name="dummy">This is always an emty string and to cause a parameter be to passed in.</param>
		Public	Sub New(dummy as String)
			' A Visual Basic structure cannot declare a parameterless Sub New, which is why
			' the constructor takes an unused string.
			Tag = New Object()
			ExtraData = new System.Collections.Generic.Dictionary(of String, Object)
		End Sub
#End Region

#Region "Main Class Methods"
		''' <summary>
		''' Retrieves the size of the string depending upon datastring format given.
		''' </summary>
		''' <param name="DataFormatString">String containing the format of the record ("MPE" or "QDBI").</param>
		''' <returns>Integer (length of record)</returns>
		Public	Shared Function GetSize(DataFormatString as String) As Integer
			' This comparison is trimmed and uppercased, like the check in
			' VOL_DED_PAYMENT.FromString. Values such as "qdbi" or " QDBI" get the QDBI size.
			If Trim(UCase(DataFormatString)) = "QDBI" Then 
				Try
					' Marshal.SizeOf measures the marshalled layout of the shared structure,
					' not the length of any string. The result depends only on the structure's
					' declared field sizes.
					Return Marshal.SizeOf(sQDBIInt)
				Catch ex as Exception
					MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw new ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			Else 
				Try
					Return Marshal.SizeOf(sHPInt)
				Catch ex as Exception
					MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw new ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End If
		End Function


#End Region

	End Structure

End Class
