Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Text

Partial Public Class PERPAY
	
	Partial Public Structure M_FIELD_DEF
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		Partial Private Structure QDBIStruct

			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim structSize As Integer = Marshal.SizeOf(Me)

					Dim strPoint As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))

					' PtrToStructure reads Marshal.SizeOf(Me) bytes from the ANSI buffer, so a
					' shorter str was first padded with spaces to the full 69-character record.
					Dim obj As Object = Marshal.PtrToStructure(strPoint, Me.GetType())

					Dim pkt As QDBIStruct = If((obj Is Nothing), New QDBIStruct(), CType(obj, QDBIStruct))

					' PtrToStructure has already copied the data into obj, so the unmanaged buffer
					' can be released here.
					Marshal.FreeHGlobal(strPoint)

					Return pkt
				Catch ex As System.Exception
					' Each catch shows a message box, which blocks until it is dismissed, and then
					' raises an ApplicationException whose text repeats the message and stack
					' trace.
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim structSize As Integer = Marshal.SizeOf(sQDBIInt)
					' A missing array yields a record of structSize spaces instead of an empty
					' string.
					If byteArray Is Nothing Then Return (New String(CChar(Space(1)), structSize))

					Dim bldr As New StringBuilder()
					For Each thisByte As Byte In byteArray
						' Chr maps each byte through the ANSI code page, which mirrors the
						' StringToHGlobalAnsi call in FromString.
						bldr.Append(Chr(thisByte))
					Next

					Return bldr.ToString()
				Catch ex As System.Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					' UnicodeEncoding produces UTF-16 with two bytes per character, so the result
					' is twice the string length.
					Dim encoding As New System.Text.UnicodeEncoding

					Return encoding.GetBytes(str)
				Catch ex As System.Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

		End Structure
	End Structure

	Partial Public Structure M_FREEZE_SSR
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		Public Tag As Object
		Public ExtraData As Collections.Generic.Dictionary(Of String, Object)
		Public IsDirty As Boolean
		Public FsrDiNo As String                                                'length:2
		Public FsrCode As String                                                'length:2
		Public FsrName As String                                                'length:30
		Public FsrAbbr As String                                                'length:8
		Public FsrFreezeFlag As String                                          'length:1
		Public FsrRfu As String                                                 'length:1
		Public FsrAuditId As String                                             'length:4
		Public FsrAuditDate As Date
		Public FsrAuditTime As Integer

		''' <summary>
		''' These shared structures are the working buffers for every instance. AsString and
		''' FromString overwrite them on each call, so concurrent conversions share one buffer.
		''' </summary>
		Private Shared sHPInt As HPStruct = Nothing
		Private Shared sQDBIInt As QDBIStruct = Nothing

		''' <summary>
		''' Structures cannot declare a parameterless constructor, so this takes an ignored
		''' argument. The constructor starts from default fields and creates Tag and ExtraData.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Collections.Generic.Dictionary(Of String, Object)
		End Sub

		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			' The name is trimmed and upper-cased first, as AsString and FromString do. "qdbi" or
			' " QDBI" gets the QDBI size, and any other value falls to the MPE size of 56.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
				Catch ex As System.Exception
					MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				Try
					Return Marshal.SizeOf(Of HPStruct)(sHPInt)
				Catch ex As System.Exception
					MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If
		End Function

		''' <summary>
		''' Any format other than "QDBI", after trimming and upper-casing, is written in the MPE
		''' layout.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			Select Case Trim(UCase(DataFormatString))
				Case "QDBI"
					Try
						' Every field is assigned on each call, so nothing from a previous
						' conversion carries over in the shared buffer.
						With sQDBIInt
							If FsrDiNo IsNot Nothing Then
								' FsrDiNo is 2 characters in memory but 3 in the DIMI record.
								' InflateString widens it here, and DeflateString in FromString
								' narrows it back to 2.
								.FsrDiNo = QSSHPNET.InflateString(FsrDiNo.PadRight(3), 3, "0", False)                   'must convert the variable length string to DIMI fixed length
							Else
								.FsrDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)				          'create empty space for the COMP because the string wasn't properly initialized.
							End If
							If FsrCode IsNot Nothing Then
								.FsrCode = QSSHPNET.VBStrToHPStr(FsrCode.PadRight(2), 2)                                        'must convert the variable length string to DIMI fixed length
							Else
								.FsrCode = QSSHPNET.VBStrToHPStr(Space(2), 2)				          'create empty space for the COMP because the string wasn't properly initialized.
							End If
							If FsrName IsNot Nothing Then
								.FsrName = QSSHPNET.VBStrToHPStr(FsrName.PadRight(30), 30)                                      'must convert the variable length string to DIMI fixed length
							Else
								.FsrName = QSSHPNET.VBStrToHPStr(Space(30), 30)				          'create empty space for the COMP because the string wasn't properly initialized.
							End If
							If FsrAbbr IsNot Nothing Then
								.FsrAbbr = QSSHPNET.VBStrToHPStr(FsrAbbr.PadRight(8), 8)                                        'must convert the variable length string to DIMI fixed length
							Else
								.FsrAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)				          'create empty space for the COMP because the string wasn't properly initialized.
							End If
							If FsrFreezeFlag IsNot Nothing Then
								.FsrFreezeFlag = QSSHPNET.VBStrToHPStr(FsrFreezeFlag.PadRight(1), 1)                            'must convert the variable length string to DIMI fixed length
							Else
								.FsrFreezeFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)				          'create empty space for the COMP because the string wasn't properly initialized.
							End If
							If FsrRfu IsNot Nothing Then
								.FsrRfu = QSSHPNET.VBStrToHPStr(FsrRfu.PadRight(1), 1)                                          'must convert the variable length string to DIMI fixed length
							Else
								.FsrRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)				          'create empty space for the COMP because the string wasn't properly initialized.
							End If
							If FsrAuditId IsNot Nothing Then
								' The DIMI audit id is 8 wide, while the MPE record uses 4.
								' PadRight only widens, so a longer value reaches the converter
								' unchanged.
								.FsrAuditId = QSSHPNET.VBStrToHPStr(FsrAuditId.PadRight(8), 8)                                  'must convert the variable length string to DIMI fixed length
							Else
								.FsrAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)				          'create empty space for the COMP because the string wasn't properly initialized.
							End If

							' An unset Date is Date.MinValue, and it is converted like any other
							' date.
							.FsrAuditDate = QSSHPNET.VBDateToHPUnsignedNum(FsrAuditDate)                    'mm/dd/yyyy' format date conversion to DIMI
							.FsrAuditTime = QSSHPNET.VarToHPUnsignedNum(FsrAuditTime, 8, 0)				                    'consider as a number (no decimals) for DIMI purposes
						End With
						' The returned string comes from the shared buffer and reflects this
						' instance's fields only as of this call.
						Return sQDBIInt.AsString
					Catch ex As System.Exception
						MsgBox("Error in public AsString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
						Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try
				Case Else
					Try
						With sHPInt
							If FsrDiNo IsNot Nothing Then
								.FsrDiNo = QSSHPNET.VBStrToHPStr(FsrDiNo.PadRight(2), 2)                                        'must convert the variable length string to COMP-3 fixed length
							Else
								.FsrDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)				          'create empty space for the COMP because the string wasn't properly initialized.
							End If
							If FsrCode IsNot Nothing Then
								.FsrCode = QSSHPNET.VBStrToHPStr(FsrCode.PadRight(2), 2)                                        'must convert the variable length string to COMP-3 fixed length
							Else
								.FsrCode = QSSHPNET.VBStrToHPStr(Space(2), 2)				          'create empty space for the COMP because the string wasn't properly initialized.
							End If
							If FsrName IsNot Nothing Then
								.FsrName = QSSHPNET.VBStrToHPStr(FsrName.PadRight(30), 30)                                      'must convert the variable length string to COMP-3 fixed length
							Else
								.FsrName = QSSHPNET.VBStrToHPStr(Space(30), 30)				          'create empty space for the COMP because the string wasn't properly initialized.
							End If
							If FsrAbbr IsNot Nothing Then
								.FsrAbbr = QSSHPNET.VBStrToHPStr(FsrAbbr.PadRight(8), 8)                                        'must convert the variable length string to COMP-3 fixed length
							Else
								.FsrAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)				          'create empty space for the COMP because the string wasn't properly initialized.
							End If
							If FsrFreezeFlag IsNot Nothing Then
								.FsrFreezeFlag = QSSHPNET.VBStrToHPStr(FsrFreezeFlag.PadRight(1), 1)                            'must convert the variable length string to COMP-3 fixed length
							Else
								.FsrFreezeFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)				          'create empty space for the COMP because the string wasn't properly initialized.
							End If
							If FsrRfu IsNot Nothing Then
								.FsrRfu = QSSHPNET.VBStrToHPStr(FsrRfu.PadRight(1), 1)                                          'must convert the variable length string to COMP-3 fixed length
							Else
								.FsrRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)				          'create empty space for the COMP because the string wasn't properly initialized.
							End If
							If FsrAuditId IsNot Nothing Then
								.FsrAuditId = QSSHPNET.VBStrToHPStr(FsrAuditId.PadRight(4), 4)                                  'must convert the variable length string to COMP-3 fixed length
							Else
								.FsrAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)				          'create empty space for the COMP because the string wasn't properly initialized.
							End If

							' In the MPE record the date and time each take 4 bytes, against 8 in
							' the DIMI record.
							.FsrAuditDate = QSSHPNET.VBDateToCOMP(FsrAuditDate)                    'mm/dd/yyyy' format date conversion to MPE COMP-3
							.FsrAuditTime = QSSHPNET.VarToCOMP(FsrAuditTime, 8, 0)				'consider as a number (no decimals) for MPE purposes
						End With
						Return sHPInt.AsString
					Catch ex As System.Exception
						MsgBox("Error in public AsString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
						Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try
			End Select
		End Function

		''' <summary>
		''' The result is a new record and Me is left unchanged. Callers must use the returned
		''' value, whose IsDirty is False and whose ExtraData is empty.
		''' </summary>
		Public Function FromString(str As String, ByVal DataFormatString As String) As M_FREEZE_SSR
			Try
				' Passing Nothing reaches the dummy-argument constructor, so Tag and ExtraData are
				' initialised.
				Dim pkt As M_FREEZE_SSR = New M_FREEZE_SSR(Nothing)
				Select Case Trim(UCase(DataFormatString))
					Case "QDBI"
						' This overwrites the shared sQDBIInt, so the parsed record lives only
						' until the next conversion on any instance.
						sQDBIInt = sQDBIInt.FromString(str)
						' CStr turns the 3-character array into a string before it is narrowed to
						' 2.
						pkt.FsrDiNo = TELTANORNetBase.QSSHPNET.DeflateString(CStr(sQDBIInt.FsrDiNo), 2, "0", True)		'Strings are not packed in COMP-3 so convert from ASCII
						pkt.FsrCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.FsrCode)		'Strings are not packed in COMP-3 so convert from ASCII
						pkt.FsrName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.FsrName)		'Strings are not packed in COMP-3 so convert from ASCII
						pkt.FsrAbbr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.FsrAbbr)		'Strings are not packed in COMP-3 so convert from ASCII
						pkt.FsrFreezeFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.FsrFreezeFlag)		'Strings are not packed in COMP-3 so convert from ASCII
						pkt.FsrRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.FsrRfu)		'Strings are not packed in COMP-3 so convert from ASCII
						pkt.FsrAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.FsrAuditId)		'Strings are not packed in COMP-3 so convert from ASCII

						pkt.FsrAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.FsrAuditDate)		'mm/dd/yyyy format date conversion from DIMI
						pkt.FsrAuditTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.FsrAuditTime, 0)	'consider as a number (no decimals) for DIMI purposes
					Case Else
						' This overwrites the shared sHPInt, so the parsed record lives only until
						' the next conversion on any instance.
						sHPInt = sHPInt.FromString(str)
						pkt.FsrDiNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.FsrDiNo)		'Strings are not packed in COMP-3 so convert from ASCII
						pkt.FsrCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.FsrCode)		'Strings are not packed in COMP-3 so convert from ASCII
						pkt.FsrName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.FsrName)		'Strings are not packed in COMP-3 so convert from ASCII
						pkt.FsrAbbr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.FsrAbbr)		'Strings are not packed in COMP-3 so convert from ASCII
						pkt.FsrFreezeFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.FsrFreezeFlag)		'Strings are not packed in COMP-3 so convert from ASCII
						pkt.FsrRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.FsrRfu)		'Strings are not packed in COMP-3 so convert from ASCII
						pkt.FsrAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.FsrAuditId)		'Strings are not packed in COMP-3 so convert from ASCII

						pkt.FsrAuditDate = QSSHPNET.COMPToVBDate(sHPInt.FsrAuditDate)		'mm/dd/yyyy format date conversion from COMP-3
						pkt.FsrAuditTime = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.FsrAuditTime, 0)		'consider as a number (no decimals) for MPE purposes
				End Select
				Return pkt
			Catch ex As System.Exception
				MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' obj is not read. The record always comes from this instance's own fields.
		''' </summary>
		Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
			Return Me.AsString(DataFormatString)
		End Function

		''' <summary>
		''' Returns a boxed copy of the newly parsed record. This instance is not filled in.
		''' </summary>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
			Return Me.FromString(str, DataFormatString)
		End Function


		''' <summary>
		''' MPE layout. Char is marshalled as one ANSI byte by default, so the widths add up to the
		''' record size: 2+2+30+8+1+1+4+4+4 = 56.
		''' </summary>
		Private Structure HPStruct        '56 bytes  MPE
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend FsrDiNo() As Char            '2
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend FsrCode() As Char            '2
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend FsrName() As Char            '30
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FsrAbbr() As Char            '8
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend FsrFreezeFlag() As Char            '1
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend FsrRfu() As Char            '1
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend FsrAuditId() As Char            '4
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend FsrAuditDate() As Char            '4
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend FsrAuditTime() As Char            '4

			''' <summary>
			''' The conversion runs through unmanaged memory so that the marshalled byte layout, not
			''' the managed field layout, decides the record bytes.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim structSize As Integer = Marshal.SizeOf(Me)

					Dim byteArray(structSize - 1) As Byte

					Dim thisStructPointer As IntPtr = Marshal.AllocHGlobal(structSize)

					' Each array is expected to hold exactly its SizeConst characters, which is
					' why AsString always passes the field width to the converters.
					Try
						Marshal.StructureToPtr(Me, thisStructPointer, True)

						' The copy is made before the buffer is freed on the next line.
						Marshal.Copy(thisStructPointer, byteArray, 0, structSize)

					Finally
						Marshal.FreeHGlobal(thisStructPointer)
					End Try

					' Each byte becomes one character, so the returned string is structSize
					' characters long: 56 here, 69 for the DIMI layout.
					Return ByteArrayToString(byteArray)
				Catch ex As System.Exception
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim structSize As Integer = Marshal.SizeOf(Me)

					Dim strPoint As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))

					' PtrToStructure reads Marshal.SizeOf(Me) bytes from the ANSI buffer, so a
					' shorter str was first padded with spaces to the full 56-character record.
					Dim obj As Object = Marshal.PtrToStructure(strPoint, Me.GetType())

					Dim pkt As HPStruct = If((obj Is Nothing), New HPStruct(), CType(obj, HPStruct))

					' PtrToStructure has already copied the data into obj, so the unmanaged buffer
					' can be released here.
					Marshal.FreeHGlobal(strPoint)

					Return pkt
				Catch ex As System.Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' A missing array yields a record of structSize spaces instead of an empty string.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim structSize As Integer = Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then Return (New String(CChar(Space(1)), structSize))

					Dim bldr As New StringBuilder()
					For Each thisByte As Byte In byteArray
						bldr.Append(Chr(thisByte))
					Next

					Return bldr.ToString()
				Catch ex As System.Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' UnicodeEncoding produces UTF-16 with two bytes per character, so the result is twice
			''' the string length.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As New System.Text.UnicodeEncoding

					Return encoding.GetBytes(str)
				Catch ex As System.Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

		End Structure

		Partial Private Structure QDBIStruct      '69 bytes  

			''' <summary>
			''' DIMI layout: 3+2+30+8+1+1+8+8+8 = 69 bytes. It is wider than the MPE record because
			''' FsrDiNo takes 3 bytes here and the audit id, date and time take 8 each.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend FsrDiNo() As Char            '3
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend FsrCode() As Char            '2
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend FsrName() As Char            '30
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FsrAbbr() As Char            '8
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend FsrFreezeFlag() As Char            '1
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend FsrRfu() As Char            '1
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FsrAuditId() As Char            '8
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FsrAuditDate() As Char            '8
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FsrAuditTime() As Char            '8
		End Structure
	End Structure

End Class
