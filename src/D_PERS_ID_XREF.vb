' Converts a record of text IDs plus an audit date and time between its field form and fixed-width
' strings in one of two layouts, picked by a format name where "QDBI" selects one layout and any
' other name selects the other. AsString pads and converts each field into a shared scratch layout
' struct. That struct marshals itself into unmanaged memory and turns each byte into one
' character. FromString runs the same path in reverse: it marshals the string into the scratch
' struct and converts each field back. ObjectToString and StringToObject expose this pair through
' IMasterfileRetriever, and a failing step shows a message box before rethrowing as
' ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Partial Public Class RETSYS
Partial Public Structure D_PERS_ID_XREF
	Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
'      12 records:
'          0043 (V)    PXRF-SSN0 {PXRF-SSN0} PIC X.
'          0043 (V)    PXRF-SSN {PXRF-SSN} PIC X(9).
'          0043 (V)    PXRF-PERS-ID {PXRF-PERS-ID} PIC X(10).
'          0043 (V)    PXRF-AUDIT-ID {PXRF-AUDIT-ID} PIC X(4).
'          0043 (V)    PXRF-AUDIT-DATE {PXRF-AUDIT-DATE} PIC S9(8) COMP. #4    (Date)
'          0043 (V)    PXRF-AUDIT-TIME {PXRF-AUDIT-TIME} PIC S9(8) COMP.

    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
        ' The name is trimmed and upper-cased, so " qdbi " selects the QDBI branch; every other
        ' value, Nothing included, falls to Case Else.
        Select Case Trim(UCase(DataFormatString))
            Case "QDBI"
                Try
                    ' sQDBIInt is shared, so each call overwrites the same instance; the QDBI
                    ' layout has no PxrfSsn0 field, so that value is not written on this path.
                    With sQDBIInt
                        ' A Nothing field becomes spaces, and a shorter value is right-padded
                        ' first, so "12345" goes to the converter as "12345" plus four spaces for
                        ' a width of 9.
                        If Not PxrfSsn Is Nothing Then .PxrfSsn = QSSHPNET.VBStrToHPStr(PxrfSsn.PadRight(9), 9) Else .PxrfSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                        If Not PxrfPersId Is Nothing Then .PxrfPersId = QSSHPNET.VBStrToHPStr(PxrfPersId.PadRight(10), 10) Else .PxrfPersId = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        ' The QDBI layout reserves 8 characters for the audit ID, so the pad width
                        ' and length here are 8, against 4 on the other path.
                        If Not PxrfAuditId Is Nothing Then .PxrfAuditId = QSSHPNET.VBStrToHPStr(PxrfAuditId.PadRight(8), 8) Else .PxrfAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' This path uses the unsigned-number converters, which suit the
                        ' 8-character date and time fields of QDBIStruct.
                        .PxrfAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PxrfAuditDate)
                        .PxrfAuditTime = QSSHPNET.VarToHPUnsignedNum(PxrfAuditTime, 8, 0)
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The dialog appears before the rethrow, and the new exception keeps only the
                    ' original message and stack trace as text, not the original exception type.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Case Else
                Try
                    With sHPInt
                        ' The HP layout starts with the one-character field, so it is filled here
                        ' and read back only on the HP path of FromString.
                        If Not PxrfSsn0 Is Nothing Then .PxrfSsn0 = QSSHPNET.VBStrToHPStr(PxrfSsn0.PadRight(1), 1) Else .PxrfSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PxrfSsn Is Nothing Then .PxrfSsn = QSSHPNET.VBStrToHPStr(PxrfSsn.PadRight(9), 9) Else .PxrfSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                        If Not PxrfPersId Is Nothing Then .PxrfPersId = QSSHPNET.VBStrToHPStr(PxrfPersId.PadRight(10), 10) Else .PxrfPersId = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        If Not PxrfAuditId Is Nothing Then .PxrfAuditId = QSSHPNET.VBStrToHPStr(PxrfAuditId.PadRight(4), 4) Else .PxrfAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' The COMP converters fill the 4-character date and time fields of
                        ' HPStruct.
                        .PxrfAuditDate = QSSHPNET.VBDateToCOMP(PxrfAuditDate)
                        .PxrfAuditTime = QSSHPNET.VarToCOMP(PxrfAuditTime, 8, 0)
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

        End Select
    End Function

	Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PERS_ID_XREF
		Try

			' Fields that the chosen branch does not assign keep whatever this constructor gives
			' them, for example PxrfSsn0 on the QDBI path.
			Dim rStruct As New D_PERS_ID_XREF(Nothing)
			Select Case Trim(UCase(DataFormatString))
				Case "QDBI"
					' The inner FromString returns a new struct, so it has to be assigned back
					' into sQDBIInt before the following lines read from it.
					sQDBIInt = sQDBIInt.FromString(str)
					rStruct.PxrfSsn = QSSHPNET.HPStrToVBStr(sQDBIInt.PxrfSsn)
					rStruct.PxrfPersId = QSSHPNET.HPStrToVBStr(sQDBIInt.PxrfPersId)
					rStruct.PxrfAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.PxrfAuditId)
					rStruct.PxrfAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PxrfAuditDate)
					' CInt throws if the decoded value cannot be converted to Integer; the Catch
					' below reports that and rethrows.
					rStruct.PxrfAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PxrfAuditTime, 0))
				Case Else
					sHPInt = sHPInt.FromString(str)
					rStruct.PxrfSsn0 = QSSHPNET.HPStrToVBStr(sHPInt.PxrfSsn0)
					rStruct.PxrfSsn = QSSHPNET.HPStrToVBStr(sHPInt.PxrfSsn)
					rStruct.PxrfPersId = QSSHPNET.HPStrToVBStr(sHPInt.PxrfPersId)
					rStruct.PxrfAuditId = QSSHPNET.HPStrToVBStr(sHPInt.PxrfAuditId)
					rStruct.PxrfAuditDate = QSSHPNET.COMPToVBDate(sHPInt.PxrfAuditDate)
					rStruct.PxrfAuditTime = CInt(QSSHPNET.COMPToVar(sHPInt.PxrfAuditTime, 0))
			End Select
			Return rStruct
		Catch ex As Exception
			MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
		End Try
	End Function

	''' <summary>
	''' obj is not read; the string comes from the instance the call is made on.
	''' </summary>
	Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
		Return AsString(DataFormatString)
	End Function

	Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
		' The returned struct is a new value boxed as the interface, and the instance that made
		' the call is left unchanged.
		Return FromString(str, DataFormatString)
	End Function

	''' <summary>
	''' The declaration order sets the marshalled order, and the SizeConst values add up to a
	''' 32-character record (1+9+10+4+4+4), so reordering or resizing a field shifts every later
	''' field in the string.
	''' </summary>
	Private Structure HPStruct
'      12 records:
'          0043 (V)    PXRF-SSN0 {PXRF-SSN0} PIC X.
'          0043 (V)    PXRF-SSN {PXRF-SSN} PIC X(9).
'          0043 (V)    PXRF-PERS-ID {PXRF-PERS-ID} PIC X(10).
'          0043 (V)    PXRF-AUDIT-ID {PXRF-AUDIT-ID} PIC X(4).
'          0043 (V)    PXRF-AUDIT-DATE {PXRF-AUDIT-DATE} PIC S9(8) COMP. #4    (Date)
'          0043 (V)    PXRF-AUDIT-TIME {PXRF-AUDIT-TIME} PIC S9(8) COMP.
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
		Friend PxrfSsn0() As Char               ' PIC X.
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
		Friend PxrfSsn() As Char                ' PIC X(9).
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
		Friend PxrfPersId() As Char             ' PIC X(10).
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
		Friend PxrfAuditId() As Char            ' PIC X(4).
		''' <summary>
		''' The date and time are kept as 4 raw characters each, written by the COMP converters and
		''' decoded by COMPToVBDate and COMPToVar.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
		Friend PxrfAuditDate() As Char          ' PIC S9(8) COMP. #1 Date
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
		Friend PxrfAuditTime() As Char          ' PIC S9(8) COMP.
		Friend Function AsString() As String
			Try
				' The byte array and the unmanaged block both use the same SizeOf, so Marshal.Copy
				' fills the whole array.
				Dim iSize As Integer = Marshal.SizeOf(Me)
				Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
				Dim pnt As IntPtr = Marshal.AllocHGlobal(iSize)
				Try
					' The fields are laid out in the block in declaration order before the block
					' is copied into the array.
					Marshal.StructureToPtr(Me, pnt, True)
					Marshal.Copy(pnt, byteArray, 0, iSize)
				Finally
					' The block is freed in Finally, so it is released even when the copy throws.
					Marshal.FreeHGlobal(pnt)
				End Try
				' Each byte becomes one character, so the 32 bytes of this layout give a
				' 32-character string.
				Return ByteArrayToString(byteArray)
			Catch ex As Exception
				MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' Returns a new struct read from str and leaves Me unchanged. A shorter str is first
		''' padded with spaces to SizeOf(Me) characters, since PtrToStructure reads that many bytes
		''' from the ANSI copy.
		''' </summary>
		Friend Function FromString(ByVal str As String) As D_PERS_ID_XREF.HPStruct
			Try
				Dim iSize As Integer = Marshal.SizeOf(Me)
				Dim pnt As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
				Dim rStruct As New D_PERS_ID_XREF.HPStruct
				rStruct = CType(Marshal.PtrToStructure(pnt, Me.GetType), D_PERS_ID_XREF.HPStruct)
				Marshal.FreeHGlobal(pnt)
				Return rStruct
			Catch ex As Exception
				MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function
		''' <summary>
		''' Chr maps each byte through the current ANSI code page, giving one character per byte; a
		''' Nothing array returns spaces with the length of the HP layout.
		''' </summary>
		Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
			Try
				Dim iSize As Integer = Marshal.SizeOf(sHPInt)
				If byteArray Is Nothing Then
					Dim strTemp As New String(CChar(Space(1)), iSize)
					Return strTemp
				End If
				Dim sReturnString As String = ""
				For Each bvar As Byte In byteArray
					sReturnString = sReturnString + Chr(bvar).ToString
				Next
				Return sReturnString
			Catch ex As Exception
				MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' UnicodeEncoding writes UTF-16, two bytes per character, so a 32-character string gives
		''' 64 bytes, not the 32 that ByteArrayToString reads.
		''' </summary>
		Private Shared Function StringToByteArray(ByVal str As String) As Byte()
			Try
				Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
				Return enc.GetBytes(str)
			Catch ex As Exception
				MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function
    End Structure
    ''' <summary>
    ''' This layout has no one-character field, and its SizeConst values add up to 43 characters
    ''' (9+10+8+8+8); declaration order sets the marshalled order.
    ''' </summary>
    Private Structure QDBIStruct
'      12 records:
'          0043 (V)    PXRF-SSN0 {PXRF-SSN0} PIC X.
'          0043 (V)    PXRF-SSN {PXRF-SSN} PIC X(9).
'          0043 (V)    PXRF-PERS-ID {PXRF-PERS-ID} PIC X(10).
'          0043 (V)    PXRF-AUDIT-ID {PXRF-AUDIT-ID} PIC X(4).
'          0043 (V)    PXRF-AUDIT-DATE {PXRF-AUDIT-DATE} PIC S9(8) COMP. #4    (Date)
'          0043 (V)    PXRF-AUDIT-TIME {PXRF-AUDIT-TIME} PIC S9(8) COMP.
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
		Friend PxrfSsn() As Char                ' PIC X(9).
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
		Friend PxrfPersId() As Char             ' PIC X(10).
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
		Friend PxrfAuditId() As Char            ' PIC X(4).
		''' <summary>
		''' The date and time take 8 characters each here, written by the unsigned-number converters
		''' and decoded by HPUnsignedNumToVBDate and HPUnsignedNumToVar.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
		Friend PxrfAuditDate() As Char          ' PIC S9(8) COMP. #1 Date
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
		Friend PxrfAuditTime() As Char          ' PIC S9(8) COMP.
		''' <summary>
		''' This uses the same marshalling as the HP AsString and gives a 43-character string for
		''' this layout.
		''' </summary>
		Friend Function AsString() As String
			Try
				Dim iSize As Integer = Marshal.SizeOf(Me)
				Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
				Dim pnt As IntPtr = Marshal.AllocHGlobal(iSize)
				Try
					Marshal.StructureToPtr(Me, pnt, True)
					Marshal.Copy(pnt, byteArray, 0, iSize)
				Finally
					Marshal.FreeHGlobal(pnt)
				End Try
				Return ByteArrayToString(byteArray)
			Catch ex As Exception
				MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' This works like the HP FromString: str is right-padded to the 43-character layout size,
		''' and a new struct is returned while Me stays unchanged.
		''' </summary>
		Friend Function FromString(ByVal str As String) As D_PERS_ID_XREF.QDBIStruct
			Try
				Dim iSize As Integer = Marshal.SizeOf(Me)
				Dim pnt As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
				Dim rStruct As New D_PERS_ID_XREF.QDBIStruct
				' Me.GetType is QDBIStruct, so PtrToStructure reads exactly this layout's size
				' from the ANSI copy.
				rStruct = CType(Marshal.PtrToStructure(pnt, Me.GetType), D_PERS_ID_XREF.QDBIStruct)
				Marshal.FreeHGlobal(pnt)
				Return rStruct
			Catch ex As Exception
				MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function
		''' <summary>
		''' A Nothing array returns spaces with the length of the QDBI layout.
		''' </summary>
		Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
			Try
				Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
				If byteArray Is Nothing Then
					Dim strTemp As New String(CChar(Space(1)), iSize)
					Return strTemp
				End If
				Dim sReturnString As String = ""
				For Each bvar As Byte In byteArray
					sReturnString = sReturnString + Chr(bvar).ToString
				Next
				Return sReturnString
			Catch ex As Exception
				MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' This returns UTF-16 bytes, two per character, like the HP version.
		''' </summary>
		Private Shared Function StringToByteArray(ByVal str As String) As Byte()
			Try
				Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
				Return enc.GetBytes(str)
			Catch ex As Exception
				MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_ID_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function
    End Structure
End Structure
End Class
