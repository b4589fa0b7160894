Option Strict Off
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY

    #Region "Masterfile Structures"

Partial Public Structure TXI_D_W2_NOPRT_AUTH
	Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

	Partial Private Structure HPStruct
		
		Private Shared Function StringToByteArray(str As String) As Byte()
			Try
				Dim enc As UnicodeEncoding = New UnicodeEncoding
				Return enc.GetBytes(str)
			Catch e As Exception
				' The message box is modal, so the exception is thrown only after the box is
				' closed. The new ApplicationException keeps the original message and stack trace
				' as text only, not as an inner exception.
				MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				Throw (New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
			End Try

		End Function
		
	End Structure
	
	''' <summary>
	''' Sequential layout with Pack:=1 and Ansi chars leaves no padding and marshals each Char as
	''' one byte. The record is therefore exactly the sum of the field widths:
	''' 3+9+8+8+8+8+8+4+30+8+4+30+20 = 148 bytes. Changing any SizeConst or the field order changes
	''' the file record width.
	''' </summary>
	<StructLayout(LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=1)> Private Structure QDBIStruct
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>  Friend W2npDiSsn As Char()
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>  Friend W2npSsn As Char()
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>  Friend W2npAuditId As Char()
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>  Friend W2npAuditDate As Char()
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>  Friend W2npAuditTime As Char()
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>  Friend W2npAuditSource As Char()
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>  Friend W2npConsentDate As Char()
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>  Friend W2npConsentEffYr As Char()
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend W2npConsentComment As Char()
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>  Friend W2npRescindDate As Char()
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>  Friend W2npRescindEffYr As Char()
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend W2npRescindComment As Char()
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend W2npMiscFlags As Char()
		
		Friend Function AsString() As String
			Try
				' The returned string has one character per marshalled byte, so its length equals
				' this size.
				Dim structSize As Integer = Marshal.SizeOf(Me)
				Dim bytArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
				Dim p As IntPtr = Marshal.AllocHGlobal(structSize)
				Try
					Marshal.StructureToPtr(Me, p, True)
					Marshal.Copy(p, bytArray, 0, structSize)
				Finally
					Marshal.FreeHGlobal(p)
				End Try
				Return ByteArrayToString(bytArray)
			Catch e As Exception
				MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				Throw (New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
			End Try
		End Function
		
		Friend Function FromString(str As String) As QDBIStruct
			Try
				Dim structSize As Integer = Marshal.SizeOf(Me)
				' PtrToStructure reads Marshal.SizeOf(Me) bytes from this buffer, so a shorter
				' str is first padded with spaces to the full record width (148 for this layout).
				' Any characters past that width are ignored.
				Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
				Dim temp As QDBIStruct = CType(Marshal.PtrToStructure(buffer, Me.GetType), QDBIStruct)
				Marshal.FreeHGlobal(buffer)
				Return temp
			Catch e As Exception
				MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				Throw (New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
			End Try
		End Function
		
		Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
			Try
				Dim iLen As Integer = Marshal.SizeOf(sQDBIInt)
				If Not byteArray Is Nothing Then
					Dim tmpString As String = ""
					For Each b As Byte In byteArray
						' Chr maps bytes above 127 through the current ANSI code page, so those
						' characters can differ between machines with different code pages.
						tmpString &= Chr(b).ToString()
					Next
					Return tmpString
				Else
					' A missing array still yields a full-width record of spaces, so callers
					' always get the fixed length.
					Return StrDup(iLen, " "c)
				End If
			Catch e As Exception
				MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				Throw (New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
			End Try
		End Function
		
		Private Shared Function StringToByteArray(str As String) As Byte()
			Try
				' UnicodeEncoding writes UTF-16 little-endian without a byte order mark, so the
				' array is twice the length of the string.
				Dim enc As UnicodeEncoding = New UnicodeEncoding
				Return enc.GetBytes(str)
			Catch e As Exception
				MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				Throw (New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
			End Try
		End Function
	End Structure

End Structure


Partial Public Structure TXI_D_W2_Record
	Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
	
    #Region "Public data fields definition"
	
	Public Tag As Object
	Public ExtraData As Generic.Dictionary(Of String, Object)
	
	Public IsDirty As Boolean
	Public W2hDiSsn As String
	Public Filler As String
	Public W2hSsn As Integer
	Public W2hDiSsn2 As String
	Public Filler2 As String
	Public W2hSsn2 As Integer
	Public W2hTaxYear As String
	Public W2hDiNo As String
	Public W2hDiTaxYear As String
	Public W2hAuditId As String
	Public W2hAuditDate As Date
	Public W2hAuditTime As String
	Public W2hData As String
	
    #End Region

    #Region "Internal structures"
    Private Shared sHPInt As HPStruct = Nothing
	''' <summary>
	''' This buffer is shared by every TXI_D_W2_Record, so each AsString or FromString call
	''' overwrites the same fields. Calls on different threads must not overlap, or one record's
	''' text can pick up another record's fields.
	''' </summary>
	Private Shared sQDBIInt As QDBIStruct = Nothing
	
    #End Region

    #Region "Public Constructors"

	''' <summary>
	''' A VB structure cannot declare its own parameterless constructor, so the unused argument is
	''' what makes this one run. A record made with plain New leaves Tag and ExtraData as Nothing.
	''' </summary>
	Public Sub New(dummy As String)
		Me.Tag = New Object
		Me.ExtraData = New Generic.Dictionary(Of String, Object)
	End Sub
    #End Region

    #Region "Public Shared Methods"
	Public Shared Function GetSize(DataFormatString As String) As Integer
		' Like AsString and FromString, this test trims and upper-cases the format first.
		' " qdbi" therefore returns the QDBI size here, and any other value falls to the
		' MPE branch.
		If Trim(UCase(DataFormatString)) = "QDBI" Then
			Try
				Return Marshal.SizeOf(sQDBIInt)
			Catch e As Exception
				MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				Throw (New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
			End Try
		Else
			Try
				Return Marshal.SizeOf(sHPInt)
			Catch e As Exception
				MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				Throw (New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
			End Try
		End If
	End Function
	
    #End Region

    #Region "Public methods"
    ''' <summary>
    ''' This function returns the current data as a proper textual data string for fread.
    ''' Numbers are properly blanked or zero filled as required by HP NewWave MPE.
    ''' Strings are properly space filled as required by HP NewWave MPE.
    ''' </summary>
    ''' <param name="DataFormatString">Format of the data to be written to disk.  Can be MPE or QDBI</param>
    ''' <returns>The textual representation as String.</returns>
    ''' <remarks>MPE: Each numeric field is translated as follows: x(n), is translated in x(n) - zero filled from left.  x is translated in a one byte length character.  x(n) is translated in n bytes character.
    ''' QDBI: Each numeric field is translated as follows: x(n), is translated in n*2 bytes length Net alphabet.  x is translated in a 2 bytes length Net alphabet. x(n) is translated in n*2 bytes length Net Alphabet
    ''' If the current structure has a substructure and DataFormatString is set to MPE then the data contained into the substructure is copied "as is" into the resulting array.
    ''' If the current structure has an array and DataFormatString is set to MPE then the data contained into the array is copied "as is" into the resulting array.</remarks>
    Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
		' Only "QDBI" after trimming and upper-casing selects the QDBI layout; every other value,
		' "MPE" included, writes the HP layout.
		Dim t As String = Trim(UCase(DataFormatString))
		If t = "QDBI" Then
			Try
				With sQDBIInt
					If Not Me.W2hDiSsn Is Nothing Then
						' PadRight only lengthens a value to the field width with spaces and never
						' shortens it. A value longer than its field is passed on at full length.
						.W2hDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Me.W2hDiSsn.PadRight(3), 3, "0", False)
					Else
						.W2hDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
					End If
					' A 9-digit field holds at most 999,999,999, while an Integer can reach
					' 2,147,483,647.
					.W2hSsn = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.W2hSsn, 9, 0)
					If Not Me.W2hTaxYear Is Nothing Then
						.W2hTaxYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.W2hTaxYear.PadRight(4), 4)
					Else
						.W2hTaxYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
					End If
					If Not Me.W2hAuditId Is Nothing Then
						.W2hAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.W2hAuditId.PadRight(8), 8)
					Else
						.W2hAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
					End If
					.W2hAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPStr(Me.W2hAuditDate, 8)
					If Not Me.W2hAuditTime Is Nothing Then
						.W2hAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.W2hAuditTime.PadRight(8), 8)
					Else
						.W2hAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
					End If
					' A Nothing string is written as a field of spaces of the same width, so the
					' record never loses its fixed length.
					If Not Me.W2hData Is Nothing Then
						.W2hData = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.W2hData.PadRight(1024), 1024)
					Else
						.W2hData = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1024), 1024)
					End If
				End With
				' This serializes the shared buffer just filled above, so no other call may change
				' it between the With block and this line.
				Return sQDBIInt.AsString
			Catch e As Exception
				MsgBox("Error in public AsString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				Throw (New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
			End Try
		Else
			Try
				With sHPInt
					
					If Not Me.W2hDiSsn Is Nothing Then
						.W2hDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.W2hDiSsn.PadRight(2), 2)
					Else
						.W2hDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
					End If
					If Not Me.Filler Is Nothing Then
						.Filler = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Filler.PadRight(1), 1)
					Else
						.Filler = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
					End If
					.W2hSsn = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.W2hSsn, 9, 0)
					
					If Not Me.W2hDiSsn2 Is Nothing Then
						.W2hDiSsn2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.W2hDiSsn2.PadRight(2), 2)
					Else
						.W2hDiSsn2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
					End If
					If Not Me.Filler2 Is Nothing Then
						.Filler2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Filler2.PadRight(1), 1)
					Else
						.Filler2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
					End If
					.W2hSsn2 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.W2hSsn2, 9, 0)
					
					If Not Me.W2hTaxYear Is Nothing Then
						.W2hTaxYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.W2hTaxYear.PadRight(4), 4)
					Else
						.W2hTaxYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
					End If
					
					If Not Me.W2hDiNo Is Nothing Then
						.W2hDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.W2hDiNo.PadRight(2), 2)
					Else
						.W2hDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
					End If
					If Not Me.W2hDiTaxYear Is Nothing Then
						.W2hDiTaxYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.W2hDiTaxYear.PadRight(4), 4)
					Else
						.W2hDiTaxYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
					End If
					If Not Me.W2hAuditId Is Nothing Then
						.W2hAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.W2hAuditId.PadRight(8), 8)
					Else
						.W2hAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
					End If
					.W2hAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPStr(Me.W2hAuditDate, 8)
					If Not Me.W2hAuditTime Is Nothing Then
						.W2hAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.W2hAuditTime.PadRight(8), 8)
					Else
						.W2hAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
					End If
					If Not Me.W2hData Is Nothing Then
						.W2hData = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.W2hData.PadRight(1024), 1024)
					Else
						.W2hData = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1024), 1024)
					End If
				End With
				Return sHPInt.AsString
			Catch e As Exception
				MsgBox("Error in public AsString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				Throw (New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
			End Try
		End If
	End Function
	
	
	''' <summary>
	''' This function accepts the data returned by fread as string and convert it to the structure format.
	''' </summary>
	''' <param name="str">The string to be parsed.</param>
	''' <param name="DataFormatString">The format of the data that are stored into the string.  Can be MPE or QDBI.</param>
	''' <returns>The structure extracted from the string.</returns>
	''' <remarks>MPE: Each numeric field is translated as follows: x(n), is translated in x(n) - zero filled from left.  x is translated in a one byte length character.  x(n) is translated in n bytes character.
	''' QDBI: Each numeric field is translated as follows: x(n), is translated in n*2 bytes length Net alphabet.  x is translated in a 2 bytes length Net alphabet. x(n) is translated in n*2 bytes length Net Alphabet
	''' If the current structure has a substructure and DataFormatString is set to MPE then the all the data to cover the substructure is extracted from the string and returned into the substructure.
	''' If the current structure has an array and DataFormatString is set to MPE then all the data to cover the array is extracted from the string and returned into the array.</remarks>
	Public Function FromString(str As String, DataFormatString As String) As TXI_D_W2_Record
		Try
			' The result is a new record built through the one-argument constructor, so Tag and
			' ExtraData exist and IsDirty is False. Me is left unchanged, and callers must use the
			' returned value.
			Dim result As TXI_D_W2_Record = New TXI_D_W2_Record(Nothing)
			Dim t As String = Trim(UCase(DataFormatString))
			If t = "QDBI" Then
				' The parsed fields stay in the shared buffer until the next call on any record
				' replaces them.
				sQDBIInt = sQDBIInt.FromString(str)
				result.W2hDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.W2hDiSsn), 2, "0", True)
				If Not CStr(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.W2hSsn), 0)) Is vbNullString Then
					result.W2hSsn = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.W2hSsn), 0))
				Else
					' Assigning Nothing to an Integer stores 0, so an empty numeric field reads
					' back as 0, the same as a stored zero.
					result.W2hSsn = Nothing
				End If
				result.W2hDiSsn2 = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.W2hDiSsn), 2, "0", True)
				If Not CStr(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.W2hSsn), 0)) Is vbNullString Then
					result.W2hSsn2 = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.W2hSsn), 0))
				Else
					result.W2hSsn2 = Nothing
				End If
				result.W2hTaxYear = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W2hTaxYear)))
				result.W2hDiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.W2hDiSsn), 2, "0", True)
				result.W2hDiTaxYear = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W2hTaxYear)))
				result.W2hAuditId = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W2hAuditId)))
				result.W2hAuditDate = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBDate(New String(sQDBIInt.W2hAuditDate)))
				result.W2hAuditTime = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W2hAuditTime)))
				result.W2hData = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W2hData)))
			Else
				' The HP branch reads each field from its own slot in the HP layout.
				sHPInt = sHPInt.FromString(str)
				result.W2hDiSsn = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.W2hDiSsn)))
				result.Filler = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler)))
				If Not CStr(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.W2hSsn), 0)) Is vbNullString Then
					result.W2hSsn = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.W2hSsn), 0))
				Else
					result.W2hSsn = Nothing
				End If
				result.W2hDiSsn2 = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.W2hDiSsn2)))
				result.Filler2 = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler2)))
				If Not CStr(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.W2hSsn2), 0)) Is vbNullString Then
					result.W2hSsn2 = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.W2hSsn2), 0))
				Else
					result.W2hSsn2 = Nothing
				End If
				result.W2hTaxYear = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.W2hTaxYear)))
				result.W2hDiNo = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.W2hDiNo)))
				result.W2hDiTaxYear = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.W2hDiTaxYear)))
				result.W2hAuditId = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.W2hAuditId)))
				result.W2hAuditDate = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBDate(New String(sHPInt.W2hAuditDate)))
				result.W2hAuditTime = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.W2hAuditTime)))
				result.W2hData = (LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.W2hData)))
			End If
			Return result
		Catch e As Exception
			MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
			Throw (New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
		End Try
	End Function
	
    #End Region

	#Region "IMasterfileRetriever"
	''' <summary>
	''' The obj argument is not used; the text always comes from this instance.
	''' </summary>
	Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
		Return AsString(DataFormatString)
	End Function

	Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
		Return FromString(str, DataFormatString)
	End Function
	#End Region

End Structure

    #End Region

End Class
