' Converts asset master-file records between public in-memory fields and fixed-width record
' strings, in one of two byte layouts chosen by a format string. D_ASSET_ACCT.AsString copies each
' field into a shared layout structure (QDBI or HP), blanking Nothing strings, padding them to
' width and converting dates and numbers through QSSHPNET. That layout's own AsString then
' marshals it to unmanaged memory and returns one character per byte. DISTRICT's QDBIStruct shows
' the pattern: fixed widths come from ByValArray sizes, and AsString and FromString pass through
' an HGlobal buffer. GetSize reports the byte length of whichever layout the format names. Because
' the layout instances are Shared, every instance of a structure writes into the same buffer.
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase.TELTANORBaseGeneration
Imports LorroZo.TELTANORNetBase.TCPClient
Imports LorroZo.TELTANORNetBase.FASTBinaryFileReader
Imports LorroZo.TELTANORNetBase
Partial Public Class FASSET


#Region "DISTRICT Structure"
	Partial Public Structure DISTRICT
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "QDBI Layout"
		''' <summary>
		''' Sequential layout with CharSet.Ansi makes each Char marshal as one byte, with no padding
		''' between fields. The record is therefore 3+30+15×2+15×8+15×12+3×8 = 387 bytes, and the
		''' field order here is the byte order of the record string. Changing a SizeConst or
		''' reordering fields shifts every offset after it.
		''' </summary>
		<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
		Private Structure QDBIStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
			 Friend No() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
			 Friend Name() As Char
			''' <summary>
			''' The fifteen UdfFieldType, UdfReportName and UdfScreenName slots are separate
			''' numbered fields, each with its own fixed place. They take 2, 8 and 12 bytes each,
			''' 30+120+180 = 330 bytes per group set.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_7() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_8() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_9() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_10() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_11() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_12() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_13() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_14() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			 Friend UdfFieldType_15() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_7() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_8() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_9() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_10() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_11() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_12() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_13() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_14() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend UdfReportName_15() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_7() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_8() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_9() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_10() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_11() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_12() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_13() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_14() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			 Friend UdfScreenName_15() As Char
			''' <summary>
			''' The three audit fields close the record at 8 bytes each, starting at byte offset 363
			''' (3+30+330), so the record ends at 387.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend AuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend AuditTime() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			 Friend AuditId() As Char


			''' <summary>
			''' Marshals this record into unmanaged memory and copies it out byte for byte. The
			''' string therefore has exactly one character per record byte, 387 for this layout, and
			''' records can be joined or sliced by position.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim intSize As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
					' Visual Basic array bounds are inclusive, so size minus one gives exactly
					' intSize bytes.
					Dim arr(Marshal.SizeOf(Of QDBIStruct)(Me) - 1) As Byte
					Dim ptr As IntPtr = Marshal.AllocHGlobal(intSize)
					Try
						' StructureToPtr writes each Char array as ANSI bytes at its declared
						' width, which is what fixes the field offsets in the output.
						Marshal.StructureToPtr(Of QDBIStruct)(Me, ptr, True)
						Marshal.Copy(ptr, arr, 0, intSize)
					Finally
						' The Finally releases the unmanaged buffer even when the copy throws,
						' before the outer Catch reports the error.
						Marshal.FreeHGlobal(ptr)
					End Try
					Return ByteArrayToString(arr)
				Catch ex As Exception
					' The message box is modal, so the caller stalls until it is dismissed. Only
					' then is the ApplicationException thrown, carrying the original message and
					' stack trace as text.
					MsgBox("Error in Internal AsString.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Builds and returns a new QDBIStruct from a record string, reading one ANSI byte per
			''' character at the same offsets AsString writes. Me is used only for its size and type
			''' and is left unchanged.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim intSize As Integer = Marshal.SizeOf(Me)
					' StringToHGlobalAnsi writes one byte per character plus a terminating zero.
					' PtrToStructure then reads a full record's worth of bytes from that buffer,
					' so a shorter str is first padded with spaces to one whole record.
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
					' PtrToStructure reads exactly intSize bytes. A string longer than the record
					' is not cut first, so only its first 387 characters are used, each field
					' taking its own slice.
					Dim buf As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)

					Marshal.FreeHGlobal(ptr)
					Return buf
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Maps each byte to one character with Chr, which uses the current ANSI code page, so
			''' the output length equals the byte count. For Nothing it returns a blank record of
			''' structSize spaces, the size of the shared sQDBIInt layout.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					Dim structSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
					Dim retval As String

					If byteArray Is Nothing Then
						retval = New String(ChrW(32), structSize)
					Else
						Dim stringBuilder As New System.Text.StringBuilder()
						For Each item As Byte In byteArray
							stringBuilder.Append(Chr(item))
						Next
						retval = stringBuilder.ToString()
					End If

					Return retval
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Encoding.Unicode is UTF-16 little-endian, two bytes per character, so "AB" gives 4
			''' bytes. Its output is therefore not the one-byte-per-character form ByteArrayToString
			''' reads, and it is not that function's inverse.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Return System.Text.Encoding.Unicode.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

		End Structure

#End Region

	End Structure
#End Region
#Region "D_ASSET_ACCT Element Layout"

	''' <summary>
	''' Asset account layout.
	''' </summary>
	Partial Public Structure D_ASSET_ACCT
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Public Declarations and initialization"

		''' <summary>
		''' A 'tag' object to use as you see fit. 
		''' </summary>
		Public Tag As Object
		''' <summary>
		''' Holds arbitrary named values alongside the record. It plays no part in AsString and
		''' stays Nothing unless the dummy-parameter constructor created it.
		''' </summary>
		Public ExtraData As Dictionary(Of String, Object)

		''' <summary>
		''' Used to track whether this instance has pending updates.
		''' </summary>
		Public IsDirty As Boolean

#End Region

#Region "Public Member Declarations"
		''' <summary>
		''' Asset Reference #
		''' </summary>
		Public FaaaRefDi		 As String	 'char(2)
		''' <summary>
		''' Asset Id #
		''' </summary>
		Public FaaaIdNo		 As String	 'char(10)
		''' <summary>
		''' Date Modified
		''' </summary>
		Public FaaaAuditDate		 As Date	 'c-date  
		''' <summary>
		''' Time Modified
		''' </summary>
		Public FaaaAuditTime		 As Integer	 'num(8,0)
		''' <summary>
		''' Who Modified
		''' </summary>
		Public FaaaAuditId		 As String	 'char(4)
		''' <summary>
		''' Account Class
		''' </summary>
		Public FaaaAcctclass		 As String	 'char(40)
		''' <summary>
		''' Gl Fund
		''' </summary>
		Public FaaaGlFund		 As String	 'char(8)
		''' <summary>
		''' Gl Sub Fund
		''' </summary>
		Public FaaaGlSubfund		 As String	 'char(8)
		''' <summary>
		''' Gl Object
		''' </summary>
		Public FaaaGlObject		 As String	 'char(8)
		''' <summary>
		''' Gasb34 Account
		''' </summary>
		Public FaaaGasb34		 As String	 'char(8)
		''' <summary>
		''' Percent
		''' </summary>
		Public FaaaPercent		 As Double	 'num(3,4)
		''' <summary>
		''' Reserved for Future Use
		''' </summary>
		Public FaaaRfu		 As String	 'char(50)
#End Region

#Region "Private Declarations"
		''' <summary>
		''' Shared, so every D_ASSET_ACCT's AsString fills this same HP layout. One conversion must
		''' finish, including building its string, before another instance's AsString starts, or
		''' fields from the two records would mix.
		''' </summary>
		Private Shared sHPInt As New HPStruct
		''' <summary>
		''' Also shared. GetSize measures it with Marshal.SizeOf, which depends only on the layout,
		''' not on the values it currently holds.
		''' </summary>
		Private Shared sQDBIInt As New QDBIStruct
#End Region

#Region "Constructor"
		''' <summary>
		''' Visual Basic structures cannot declare a parameterless constructor, so the unused dummy
		''' argument is what lets this initialisation run. A D_ASSET_ACCT made with New
		''' D_ASSET_ACCT() leaves Tag and ExtraData as Nothing.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object()
			ExtraData = New Dictionary(Of String, Object)
		End Sub
#End Region

#Region "Public Methods"
		''' <summary>
		''' This trims and upper-cases the format before comparing against "QDBI", as AsString does.
		''' Any other value, including Nothing, returns the HP record size.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					Return Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>D_ASSET_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>D_ASSET_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				Try
					' An unknown or blank format lands here, so a misspelt "QDBI" silently yields
					' the HP size.
					Return Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>D_ASSET_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>D_ASSET_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If
		End Function

		''' <summary>
		''' Picks the layout from the format and copies each public field into the matching shared
		''' structure, converted by QSSHPNET to that layout's width. It then returns that
		''' structure's own AsString. The two layouts give the same field different widths and
		''' encodings, so one record produces different strings per format.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			Dim strFormat As String = Trim(UCase(DataFormatString))
			If strFormat = "QDBI" Then
				Try
					With sQDBIInt
						' The QDBI reference is widened to 3 characters, against 2 in the HP
						' branch, and InflateString is given "0" as its fill argument. A Nothing
						' value still starts as three spaces.
						If FaaaRefDi IsNot Nothing Then
							.FaaaRefDi = CType(QSSHPNET.InflateString(FaaaRefDi.PadRight(3), 3, "0", False), Char())
						Else
							.FaaaRefDi = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
						End If
						' Example: "A123" becomes "A123" plus six spaces, 10 characters, before
						' VBStrToHPStr; Nothing becomes ten spaces. PadRight only lengthens, so a
						' longer value reaches the converter unchanged, with the width passed
						' alongside.
						If FaaaIdNo IsNot Nothing Then
							.FaaaIdNo = CType(QSSHPNET.VBStrToHPStr(FaaaIdNo.PadRight(10), 10), Char())
						Else
							.FaaaIdNo = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
						End If
						' Date and time are encoded numerically rather than as text:
						' VBDateToHPUnsignedNum and VarToHPUnsignedNum (8 digits, 0 decimals)
						' here, against the COMP converters in the HP branch.
						.FaaaAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(FaaaAuditDate), Char())
						.FaaaAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(FaaaAuditTime, 8, 0), Char())
						If FaaaAuditId IsNot Nothing Then
							' The QDBI audit id is 8 wide, against 4 in the HP branch.
							.FaaaAuditId = CType(QSSHPNET.VBStrToHPStr(FaaaAuditId.PadRight(8), 8), Char())
						Else
							.FaaaAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
						End If
						If FaaaAcctclass IsNot Nothing Then
							' The account class is 50 wide in QDBI but 40 in HP, although the
							' field note says char(40).
							.FaaaAcctclass = CType(QSSHPNET.VBStrToHPStr(FaaaAcctclass.PadRight(50), 50), Char())
						Else
							.FaaaAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
						End If
						If FaaaGlFund IsNot Nothing Then
							.FaaaGlFund = CType(QSSHPNET.VBStrToHPStr(FaaaGlFund.PadRight(8), 8), Char())
						Else
							.FaaaGlFund = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
						End If
						If FaaaGlSubfund IsNot Nothing Then
							.FaaaGlSubfund = CType(QSSHPNET.VBStrToHPStr(FaaaGlSubfund.PadRight(8), 8), Char())
						Else
							.FaaaGlSubfund = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
						End If
						If FaaaGlObject IsNot Nothing Then
							.FaaaGlObject = CType(QSSHPNET.VBStrToHPStr(FaaaGlObject.PadRight(8), 8), Char())
						Else
							.FaaaGlObject = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
						End If
						If FaaaGasb34 IsNot Nothing Then
							.FaaaGasb34 = CType(QSSHPNET.VBStrToHPStr(FaaaGasb34.PadRight(8), 8), Char())
						Else
							.FaaaGasb34 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
						End If
						' VarToQDBISignedNum gets 3 and 4 as its size arguments, matching the
						' num(3,4) note on the field. The HP branch passes the same arguments to
						' VarToCOMP3.
						.FaaaPercent = CType(QSSHPNET.VarToQDBISignedNum(FaaaPercent, 3, 4), Char())
					End With
					' Serialises whatever the shared sQDBIInt now holds. Fields this branch does
					' not assign keep whatever value they held before this call.
					Return sQDBIInt.AsString()
				Catch ex As Exception
					MsgBox("Error in public AsString.  Class>FASSET and structure>D_ASSET_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in public AsString.  Class>FASSET and structure>D_ASSET_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				' Every format other than "QDBI", including Nothing or blank, is encoded in the HP
				' layout.
				Try
					With sHPInt
						If FaaaRefDi IsNot Nothing Then
							.FaaaRefDi = CType(QSSHPNET.VBStrToHPStr(FaaaRefDi.PadRight(2), 2), Char())
						Else
							.FaaaRefDi = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
						End If
						If FaaaIdNo IsNot Nothing Then
							.FaaaIdNo = CType(QSSHPNET.VBStrToHPStr(FaaaIdNo.PadRight(10), 10), Char())
						Else
							.FaaaIdNo = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
						End If
						' The HP layout stores the date through VBDateToCOMP and the time through
						' VarToCOMP with 8 digits and 0 decimals.
						.FaaaAuditDate = CType(QSSHPNET.VBDateToCOMP(FaaaAuditDate), Char())
						.FaaaAuditTime = CType(QSSHPNET.VarToCOMP(FaaaAuditTime, 8, 0), Char())
						If FaaaAuditId IsNot Nothing Then
							.FaaaAuditId = CType(QSSHPNET.VBStrToHPStr(FaaaAuditId.PadRight(4), 4), Char())
						Else
							.FaaaAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
						End If
						If FaaaAcctclass IsNot Nothing Then
							.FaaaAcctclass = CType(QSSHPNET.VBStrToHPStr(FaaaAcctclass.PadRight(40), 40), Char())
						Else
							.FaaaAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
						End If
						If FaaaGlFund IsNot Nothing Then
							.FaaaGlFund = CType(QSSHPNET.VBStrToHPStr(FaaaGlFund.PadRight(8), 8), Char())
						Else
							.FaaaGlFund = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
						End If
						If FaaaGlSubfund IsNot Nothing Then
							.FaaaGlSubfund = CType(QSSHPNET.VBStrToHPStr(FaaaGlSubfund.PadRight(8), 8), Char())
						Else
							.FaaaGlSubfund = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
						End If
						If FaaaGlObject IsNot Nothing Then
							.FaaaGlObject = CType(QSSHPNET.VBStrToHPStr(FaaaGlObject.PadRight(8), 8), Char())
						Else
							.FaaaGlObject = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
						End If
						If FaaaGasb34 IsNot Nothing Then
							.FaaaGasb34 = CType(QSSHPNET.VBStrToHPStr(FaaaGasb34.PadRight(8), 8), Char())
						Else
							.FaaaGasb34 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
						End If
						.FaaaPercent = CType(QSSHPNET.VarToCOMP3(FaaaPercent, 3, 4), Char())
						' The reserved field is written at 50 characters, and is all blanks when
						' Nothing.
						If FaaaRfu IsNot Nothing Then
							.FaaaRfu = CType(QSSHPNET.VBStrToHPStr(FaaaRfu.PadRight(50), 50), Char())
						Else
							.FaaaRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
						End If
					End With
					' Returns the HP layout's string, whose length is GetSize with any format
					' other than "QDBI", provided its AsString follows the same
					' one-character-per-byte pattern.
					Return sHPInt.AsString()
				Catch ex As Exception
					MsgBox("Error in public AsString.  Class>FASSET and structure>D_ASSET_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in public AsString.  Class>FASSET and structure>D_ASSET_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If
		End Function
#End Region

End Structure

#End Region


End Class
