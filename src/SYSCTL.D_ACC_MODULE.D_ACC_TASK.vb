' Converts access-control task records between a .NET structure and fixed-width strings in one of
' two layouts, picked by a format name: "QDBI" selects QDBIStruct and any other value selects
' HPStruct. D_ACC_TASK.AsString copies each public field into a shared layout structure, padding
' strings to set widths, then returns that structure's string form. FromString goes the other way
' and builds a new D_ACC_TASK. The QDBIStruct members shown under D_ACC_MODULE do the byte-level
' work by marshaling the structure to unmanaged memory and turning each byte into one character.
' The two shared layout structures are reused by every call, so each conversion overwrites the
' previous one's field values.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Partial Public Class SYSCTL
#Region "STRUCTURE D_ACC_MODULE"


	Partial Public Structure D_ACC_MODULE
		Implements IMasterfileRetriever

		'Private part of class
		'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'DECLARE PRIVATE STRUCTURE FOR ACCESS CONTROL:  @ACC/MODULE
		'********************************************************************************
		'*   PARAM (ACC) STRUCTURE (ACC/MODULE)
		'********************************************************************************
		Partial Private Structure QDBIStruct

			'---------------------------------------------------------------------------
			Friend Function AsString() As String
				'needs to be Friend so calling program can convert structure to string
				'**********************************************************************
				' Convert from D_ACC_MODULE (@ACC/MODULE) structure returned from database to string
				'**********************************************************************
				Dim b As Integer
				Dim Str As String
				Dim bytes As Byte()
				Dim sTmp As String

				Try
					'get size of structure to create byte array to return from function
					b = Marshal.SizeOf(Me)
					' Create a byte array and copy the structure into it.
					ReDim bytes(Marshal.SizeOf(Me) - 1)
					' AllocHGlobal gives a block of exactly b bytes, the marshaled size.
					' StructureToPtr lays the fields out there in marshaled form, and Copy reads
					' those b bytes back into the managed array.
					Dim pnt As IntPtr = Marshal.AllocHGlobal(b)
					Try
						Marshal.StructureToPtr(Me, pnt, True)
						Marshal.Copy(pnt, bytes, 0, b)
					Finally
						' This runs in the inner Finally, so the unmanaged block is freed even
						' when StructureToPtr or Copy throws.
						Marshal.FreeHGlobal(pnt)
					End Try
					' Each byte becomes one character, so the string has exactly SizeOf(Me)
					' characters. For example, a 200-byte layout yields a 200-character string.
					Str = ByteArrayToString(bytes)
					Return Str

				Catch excp As Exception
					' Every failure here is shown in a modal message box with its message and
					' stack trace. It is then thrown again as an ApplicationException carrying the
					' same text, so callers never see the original exception type.
					sTmp = "Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_MODULE.  " & "message>" & _
					excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString
					MsgBox(sTmp)
					Throw New ApplicationException(sTmp)
				End Try

			End Function 'ToString

			'------------------------------------------------------------------------------------
			Friend Function FromString(ByVal str As String) As D_ACC_MODULE.QDBIStruct
				'needs to be Friend so calling program can convert to structure from string
				'*******************************************************************
				' Convert _D_ACC_MODULE (@ACC/MODULE) from database to D_ACC_MODULE (@ACC/MODULE) structure
				'*******************************************************************
				Dim i As Int32
				Dim pnt As IntPtr
				Dim sTmp As String

				Try
					i = Marshal.SizeOf(Me)
					' StringToHGlobalAnsi copies the text as ANSI with a terminating null. A
					' shorter str is first padded with spaces to the structure size, so
					' PtrToStructure does not read past the copied text.
					pnt = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))

					' PtrToStructure builds a new QDBIStruct from the unmanaged bytes. Me supplies
					' only the type and size, so the instance this is called on is left unchanged
					' and the caller must assign the returned value.
					FromString = CType(Marshal.PtrToStructure(pnt, Me.GetType), D_ACC_MODULE.QDBIStruct)

					Marshal.FreeHGlobal(pnt)
				Catch excp As Exception
					sTmp = "Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_MODULE.  " & "message>" & _
					excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString
					MsgBox(sTmp)
					Throw New ApplicationException(sTmp)
				End Try

			End Function 'fromstring
			'----------------------------------------------------------------------------------------------
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Dim i As Int32
				Dim sTmp As String
				'------------------------------------------------------
				' Convert a byte array to a string.
				' convert any possible dbnulls to empty strings.
				'------------------------------------------------------
				Try
					'get size of structure to create byte array to return from function
					i = Marshal.SizeOf(SYSCTL.D_ACC_MODULE.sQDBIInt)
					' Nothing input yields a string of spaces as long as the marshaled size of
					' D_ACC_MODULE.sQDBIInt, instead of an empty string.
					If byteArray Is Nothing Then
						Return New String(CChar(Microsoft.VisualBasic.Space(1)), i)
					End If
					Dim myString As StringBuilder = New StringBuilder()
					For Each byteValue As Byte In byteArray
						' Chr turns each byte into one character, using the current code page for
						' values above 127. Byte 0 becomes a null character rather than being
						' dropped, so the string length always equals the array length.
						myString.Append(Microsoft.VisualBasic.Chr(byteValue))
					Next byteValue
					Return myString.ToString()
				Catch excp As Exception
					sTmp = "Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_MODULE.  " & "message>" & _
					excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString
					MsgBox(sTmp)
					Throw New ApplicationException(sTmp)
				End Try

			End Function 'ByteArrayToString

			'-----------------------------------------------------------------------------------------------------
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Dim sTmp As String
				'---------------------------------------------------
				' Convert a string into a byte array
				'---------------------------------------------------
				Try
					' UnicodeEncoding writes UTF-16 little-endian, two bytes per character with no
					' byte-order mark, so "AB" gives four bytes. That makes this function not the
					' inverse of ByteArrayToString, which reads one byte per character.
					Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
					Return encoding.GetBytes(str)
				Catch excp As Exception
					sTmp = "Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_MODULE.  " & "message>" & _
					excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString
					MsgBox(sTmp)
					Throw New ApplicationException(sTmp)
				End Try

			End Function 'StringToByteArray
			'---------------------------------------------------------------------------

		End Structure 'QDBIStruct

	End Structure

#End Region

#Region "STRUCTURE D_ACC_TASK"
	Partial Public Structure D_ACC_TASK
		Implements IMasterfileRetriever

		''' <summary>
		''' Tag, ExtraData and IsDirty live only in memory: neither AsString nor FromString reads or
		''' writes them. A value rebuilt by FromString therefore has IsDirty False and an empty
		''' ExtraData.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean
		''' <summary>
		''' The four Cti* fields are written only in the HP layout. The QDBI branch of AsString
		''' ignores them, and the QDBI branch of FromString fills them with copies of ClassId,
		''' TiAppId, TiModId and TiTaskId.
		''' </summary>
		Public CtiClassId As String
		Public CtiAppId As String
		Public CtiModId As String
		Public CtiTaskId As String
		Public ClassId As String
		Public TiAppId As String
		Public TiModId As String
		Public TiTaskId As String
		Public AuditId As String
		Public AuditDate As DateTime
		Public AuditTime As Integer
		Public TaskOption As String
		Public EnabledFlag As String
		Public AccessFlag As String
		''' <summary>
		''' Pic is written only in the HP layout and Filler only in the QDBI layout. Each stays
		''' Nothing when a record is read in the other format.
		''' </summary>
		Public Pic As String
		Public Filler As String

		''' <summary>
		''' Both layout instances are Shared, so every D_ACC_TASK value uses the same pair. AsString
		''' overwrites their fields and FromString replaces them whole.
		''' </summary>
		Private Shared sHPInt As New HPStruct
		Private Shared sQDBIInt As New QDBIStruct
		''' <summary>
		''' Visual Basic structures cannot declare a parameterless Sub New, so the ignored dummy
		''' argument is how a value gets a non-Nothing Tag and an empty ExtraData. A default
		''' D_ACC_TASK leaves both Nothing.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
		End Sub
		''' <summary>
		''' Returns the marshaled byte length of the chosen layout. Any format other than QDBI,
		''' including an empty string or Nothing, gets the HP size.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			Dim sTmp As String
			' The format is trimmed and uppercased first here, as in AsString and FromString. So
			' " qdbi" gives the QDBI size here and the QDBI record there.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				' Marshal.SizeOf on the shared instance depends only on the layout's declared
				' fields, never on their current contents.
				Try
					'get size of structure to create byte array to return from function
					GetSize = Marshal.SizeOf(sQDBIInt)
				Catch excp As Exception
					sTmp = "Error in GetSizeQDBI.  Class>SYSCTL and structure>D_ACC_TASK.  " & "message>" & _
					excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString
					MsgBox(sTmp)
					Throw New ApplicationException(sTmp)
				End Try

			Else
				Try
					'get size of structure to create byte array to return from function
					GetSize = Marshal.SizeOf(sHPInt)
				Catch excp As Exception
					sTmp = "Error in GetSizeMPE.  Class>SYSCTL and structure>D_ACC_TASK.  " & "message>" & _
					excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString
					MsgBox(sTmp)
					Throw New ApplicationException(sTmp)
				End Try

			End If
		End Function
		''' <summary>
		''' Fills the shared layout chosen by the format from this value's fields, then returns that
		''' layout's string form. The D_ACC_TASK value itself is not changed.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			'**********************************************************************
			' Convert from D_ACC_TASK (@ACC/TASK) structure to string
			'**********************************************************************
			Dim sFmt As String
			Dim sTmp As String

			sFmt = Trim(UCase(DataFormatString))
			If sFmt = "QDBI" Then
				Try
					With sQDBIInt
						'------------------------------------------------
						If ClassId Is Nothing Then
							' Every string field follows one pattern. Nothing becomes spaces of
							' the field width; otherwise the value is right-padded to that width
							' and handed to VBStrToHPStr with the width. PadRight never shortens,
							' so a 35-character ClassId is passed unchanged with width 30.
							.ClassId = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30)
						Else
							.ClassId = QSSHPNET.VBStrToHPStr(ClassId.PadRight(30), 30)
						End If

						If TiAppId Is Nothing Then
							.TiAppId = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(16), 16)
						Else
							.TiAppId = QSSHPNET.VBStrToHPStr(TiAppId.PadRight(16), 16)
						End If

						If TiModId Is Nothing Then
							.TiModId = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(16), 16)
						Else
							.TiModId = QSSHPNET.VBStrToHPStr(TiModId.PadRight(16), 16)
						End If

						If TiTaskId Is Nothing Then
							.TiTaskId = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(16), 16)
						Else
							.TiTaskId = QSSHPNET.VBStrToHPStr(TiTaskId.PadRight(16), 16)
						End If
						'------------------------------------------------
						If AuditId Is Nothing Then
							.AuditId = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8)
						Else
							' AuditId is 8 characters wide in the QDBI layout against 4 in the HP
							' layout below.
							.AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
						End If

						' QDBI stores AuditDate and AuditTime with the unsigned-number converters.
						' The HP branch uses the COMP converters for the same two fields, passing
						' the same 8 and 0 arguments for AuditTime.
						.AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)

						.AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)

						If TaskOption Is Nothing Then
							.TaskOption = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(60), 60)
						Else
							.TaskOption = QSSHPNET.VBStrToHPStr(TaskOption.PadRight(60), 60)
						End If

						If EnabledFlag Is Nothing Then
							.EnabledFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
						Else
							.EnabledFlag = QSSHPNET.VBStrToHPStr(EnabledFlag.PadRight(1), 1)
						End If

						If AccessFlag Is Nothing Then
							.AccessFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
						Else
							.AccessFlag = QSSHPNET.VBStrToHPStr(AccessFlag.PadRight(1), 1)
						End If

						If Filler Is Nothing Then
							' In this layout the last 18-character slot holds Filler, not Pic. The
							' Cti* fields have no place in it at all.
							.Filler = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(18), 18)
						Else
							.Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(18), 18)
						End If
						'---------------------------------------------------------------------------
					End With
					Return sQDBIInt.AsString()

				Catch excp As Exception
					sTmp = "Error in public AsString.  Class>SYSCTL and structure>D_ACC_TASK.  " & "message>" & _
					excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString
					MsgBox(sTmp)
					Throw New ApplicationException(sTmp)
				End Try
			Else
				Try
					With sHPInt
						'------------------------------------------------
						If CtiClassId Is Nothing Then
							.CtiClassId = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30)
						Else
							.CtiClassId = QSSHPNET.VBStrToHPStr(CtiClassId.PadRight(30), 30)
						End If

						If CtiAppId Is Nothing Then
							.CtiAppId = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(16), 16)
						Else
							.CtiAppId = QSSHPNET.VBStrToHPStr(CtiAppId.PadRight(16), 16)
						End If

						If CtiModId Is Nothing Then
							.CtiModId = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(16), 16)
						Else
							.CtiModId = QSSHPNET.VBStrToHPStr(CtiModId.PadRight(16), 16)
						End If

						If CtiTaskId Is Nothing Then
							.CtiTaskId = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(16), 16)
						Else
							.CtiTaskId = QSSHPNET.VBStrToHPStr(CtiTaskId.PadRight(16), 16)
						End If

						'------------------------------------------------
						If ClassId Is Nothing Then
							.ClassId = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30)
						Else
							.ClassId = QSSHPNET.VBStrToHPStr(ClassId.PadRight(30), 30)
						End If

						If TiAppId Is Nothing Then
							.TiAppId = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(16), 16)
						Else
							.TiAppId = QSSHPNET.VBStrToHPStr(TiAppId.PadRight(16), 16)
						End If

						If TiModId Is Nothing Then
							.TiModId = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(16), 16)
						Else
							.TiModId = QSSHPNET.VBStrToHPStr(TiModId.PadRight(16), 16)
						End If

						If TiTaskId Is Nothing Then
							.TiTaskId = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(16), 16)
						Else
							.TiTaskId = QSSHPNET.VBStrToHPStr(TiTaskId.PadRight(16), 16)
						End If
						'------------------------------------------------
						If AuditId Is Nothing Then
							' With width 4, "AB" is padded to "AB  ". A 7-character id such as
							' "ABCDEFG" passes through PadRight unchanged, while in the QDBI
							' branch it would be padded to 8.
							.AuditId = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4)
						Else
							.AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
						End If

						.AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)

						.AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)

						If TaskOption Is Nothing Then
							.TaskOption = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(60), 60)
						Else
							.TaskOption = QSSHPNET.VBStrToHPStr(TaskOption.PadRight(60), 60)
						End If

						If EnabledFlag Is Nothing Then
							.EnabledFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
						Else
							.EnabledFlag = QSSHPNET.VBStrToHPStr(EnabledFlag.PadRight(1), 1)
						End If

						If AccessFlag Is Nothing Then
							.AccessFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
						Else
							.AccessFlag = QSSHPNET.VBStrToHPStr(AccessFlag.PadRight(1), 1)
						End If

						If Pic Is Nothing Then
							' Pic takes the final 18-character slot that Filler holds in the QDBI
							' layout.
							.Pic = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(18), 18)
						Else
							.Pic = QSSHPNET.VBStrToHPStr(Pic.PadRight(18), 18)
						End If
						'---------------------------------------------------------------------------
					End With
					Return sHPInt.AsString()

				Catch excp As Exception
					sTmp = "Error in public AsString.  Class>SYSCTL and structure>D_ACC_TASK.  " & "message>" & _
					excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString
					MsgBox(sTmp)
					Throw New ApplicationException(sTmp)
				End Try
			End If
		End Function
		'---------------------------------------------------------------------------------
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ACC_TASK
			'*************************************************************************
			'convert from _D_ACC_TASK (@ACC/TASK) database record to D_ACC_TASK structure
			'*************************************************************************
			Dim sFmt As String
			Dim sTmp As String
			' sAns starts from the dummy-argument constructor, so Tag and ExtraData are fresh
			' objects. Any field the chosen layout lacks stays Nothing.
			Dim sAns As New D_ACC_TASK(Nothing)
			sFmt = Trim(UCase(DataFormatString))
			If sFmt = "QDBI" Then
				Try
					' The result is assigned back because FromString returns a new layout value
					' rather than filling the one it is called on.
					sQDBIInt = sQDBIInt.FromString(str)
					' QDBI records carry no Cti* fields, so CtiClassId through CtiTaskId are
					' copied from the same ClassId and Ti* slots read just below. A QDBI round
					' trip therefore turns any differing Cti* values into copies of the Ti*
					' values.
					With sQDBIInt
						'------------------------------------------------------------------
						sAns.CtiClassId = QSSHPNET.HPStrToVBStr(.ClassId)
						sAns.CtiAppId = QSSHPNET.HPStrToVBStr(.TiAppId)
						sAns.CtiModId = QSSHPNET.HPStrToVBStr(.TiModId)
						sAns.CtiTaskId = QSSHPNET.HPStrToVBStr(.TiTaskId)
						sAns.ClassId = QSSHPNET.HPStrToVBStr(.ClassId)
						sAns.TiAppId = QSSHPNET.HPStrToVBStr(.TiAppId)
						sAns.TiModId = QSSHPNET.HPStrToVBStr(.TiModId)
						sAns.TiTaskId = QSSHPNET.HPStrToVBStr(.TiTaskId)
						'------------------------------------------------------------------
						sAns.AuditId = QSSHPNET.HPStrToVBStr(.AuditId)
						' Date and time are read back with the unsigned-number converters,
						' matching how the QDBI branch of AsString wrote them.
						sAns.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(.AuditDate)
						sAns.AuditTime = QSSHPNET.HPUnsignedNumToVar(.AuditTime, 0)
						sAns.TaskOption = QSSHPNET.HPStrToVBStr(.TaskOption)
						sAns.EnabledFlag = QSSHPNET.HPStrToVBStr(.EnabledFlag)
						sAns.AccessFlag = QSSHPNET.HPStrToVBStr(.AccessFlag)
						sAns.Filler = QSSHPNET.HPStrToVBStr(.Filler)

					End With

				Catch excp As Exception
					sTmp = "Error in Public FromString.  Class>SYSCTL and structure>D_ACC_TASK.  " & "message>" & _
					excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString
					MsgBox(sTmp)
					Throw New ApplicationException(sTmp)
				End Try

			Else
				Try
					sHPInt = sHPInt.FromString(str)
					' Unlike the QDBI branch, each Cti* field here is read from its own slot in
					' the HP layout.
					With sHPInt
						'------------------------------------------------------------------
						sAns.CtiClassId = QSSHPNET.HPStrToVBStr(.CtiClassId)
						sAns.CtiAppId = QSSHPNET.HPStrToVBStr(.CtiAppId)
						sAns.CtiModId = QSSHPNET.HPStrToVBStr(.CtiModId)
						sAns.CtiTaskId = QSSHPNET.HPStrToVBStr(.CtiTaskId)
						sAns.ClassId = QSSHPNET.HPStrToVBStr(.ClassId)
						sAns.TiAppId = QSSHPNET.HPStrToVBStr(.TiAppId)
						sAns.TiModId = QSSHPNET.HPStrToVBStr(.TiModId)
						sAns.TiTaskId = QSSHPNET.HPStrToVBStr(.TiTaskId)
						'------------------------------------------------------------------
						sAns.AuditId = QSSHPNET.HPStrToVBStr(.AuditId)
						' The COMP readers here mirror VBDateToCOMP and VarToCOMP in AsString's HP
						' branch.
						sAns.AuditDate = QSSHPNET.COMPToVBDate(.AuditDate)
						sAns.AuditTime = QSSHPNET.COMPToVar(.AuditTime, 0)
						sAns.TaskOption = QSSHPNET.HPStrToVBStr(.TaskOption)
						sAns.EnabledFlag = QSSHPNET.HPStrToVBStr(.EnabledFlag)
						sAns.AccessFlag = QSSHPNET.HPStrToVBStr(.AccessFlag)
						sAns.Pic = QSSHPNET.HPStrToVBStr(.Pic)

					End With

				Catch excp As Exception
					sTmp = "Error in Public FromString.  Class>SYSCTL and structure>D_ACC_TASK.  " & "message>" & _
					excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString
					MsgBox(sTmp)
					Throw New ApplicationException(sTmp)
				End Try
			End If
			' The answer is a new D_ACC_TASK. The value FromString is called on is not modified,
			' so callers must use the returned value.
			Return sAns

		End Function 'FromString
		'----------------------------------------------------------------------------------------
		Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
			' obj is ignored: the string always comes from the value this method is called on, not
			' from the argument.
			Return AsString(DataFormatString)
		End Function
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
			' CType boxes the returned structure into the interface. Later changes made through
			' that interface act on the boxed copy, not on any variable holding the structure.
			Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
		End Function
	End Structure

#End Region 'STRUCTURE D_ACC_TASK

End Class
