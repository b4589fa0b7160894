Imports LorroZo.TELTANORNetBase
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports System.Math
Imports System.Runtime.InteropServices

Partial Public Class FASSET


	Partial Public Structure ASSET_TYPE
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		Public DiNo As String
		Public CaNo As String
		Public No As String
		Public Name As String
		Public NameAbbr As String
		Public Life As Integer
		Public SalvageRate As Integer
		Public AuditDate As Date
		Public AuditTime As Integer
		Public AuditId As Integer

		Private Structure HPStruct
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend CaNo() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend No() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Life() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend SalvageRate() As Char
			Friend Function AsString() As String
				Try
					Dim iLen As Integer = Marshal.SizeOf(Me)
					Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
					Dim pMem As IntPtr = Marshal.AllocHGlobal(iLen)
					Try
						Marshal.StructureToPtr(Me, pMem, True)
						Marshal.Copy(pMem, byteArray, 0, iLen)
					Finally
						Marshal.FreeHGlobal(pMem)
					End Try
					Return ByteArrayToString(byteArray)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim iLen As Integer = Marshal.SizeOf(Me)
					Dim pMem As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
					Dim obj As Object = Marshal.PtrToStructure(pMem, Me.GetType)
					Dim result As HPStruct = If(obj Is Nothing, CType(Nothing, HPStruct), CType(obj, HPStruct))
					Marshal.FreeHGlobal(pMem)
					Return result
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					Dim iLen As Integer = Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then
						Return New String(CChar(Space(1)), iLen)
					Else
						Dim objStringBuilder As New StringBuilder()
						For Each Value As Byte In byteArray
							objStringBuilder.Append(Chr(Value))
						Next
						Return objStringBuilder.ToString
					End If
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As New System.Text.UnicodeEncoding()
					Return encoding.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
		End Structure


		Private Structure QDBIStruct
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend CaNo() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend No() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Life() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend SalvageRate() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char

			Friend Function AsString() As String
				Try
					Dim iLen As Integer = Marshal.SizeOf(Me)
					Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
					Dim pMem As IntPtr = Marshal.AllocHGlobal(iLen)
					Try
						Marshal.StructureToPtr(Me, pMem, True)
						Marshal.Copy(pMem, byteArray, 0, iLen)
					Finally
						Marshal.FreeHGlobal(pMem)
					End Try
					Return ByteArrayToString(byteArray)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim iLen As Integer = Marshal.SizeOf(Me)
					Dim pMem As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
					Dim obj As Object = Marshal.PtrToStructure(pMem, Me.GetType)
					Dim result As QDBIStruct = If(obj Is Nothing, CType(Nothing, QDBIStruct), CType(obj, QDBIStruct))
					Marshal.FreeHGlobal(pMem)
					Return result
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					Dim iLen As Integer = Marshal.SizeOf(sQDBIInt)
					If byteArray Is Nothing Then
						Return New String(CChar(Space(1)), iLen)
					Else
						Dim objStringBuilder As New StringBuilder()
						For Each Value As Byte In byteArray
							objStringBuilder.Append(Chr(Value))
						Next
						Return objStringBuilder.ToString
					End If
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As New System.Text.UnicodeEncoding()
					Return encoding.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
		End Structure

		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			Dim sHold As String
			Dim sTrimmedUCase As String
			sTrimmedUCase = Trim(UCase(DataFormatString))
			If sTrimmedUCase = "QDBI" Then
				Try

					If Me.DiNo IsNot Nothing Then
						sQDBIInt.DiNo = CType(QSSHPNET.InflateString(Me.DiNo.PadRight(3), 3, "0", False), Char())
					Else
						sQDBIInt.DiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
					End If
					If Me.CaNo IsNot Nothing Then
						sQDBIInt.CaNo = CType(QSSHPNET.VBStrToHPStr(Me.CaNo.PadRight(2), 2), Char())
					Else
						sQDBIInt.CaNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
					End If
					If Me.No IsNot Nothing Then
						sQDBIInt.No = CType(QSSHPNET.VBStrToHPStr(Me.No.PadRight(3), 4), Char())
					Else
						sQDBIInt.No = CType(QSSHPNET.VBStrToHPStr(Space(3), 4), Char())
					End If
					If Me.Name IsNot Nothing Then
						sQDBIInt.Name = CType(QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30), Char())
					Else
						sQDBIInt.Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
					End If
					If Me.NameAbbr IsNot Nothing Then
						sQDBIInt.NameAbbr = CType(QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8), Char())
					Else
						sQDBIInt.NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
					End If

					sQDBIInt.Life = CType(QSSHPNET.VarToHPUnsignedNum(CObj(Me.Life), 2, 0), Char())

					sQDBIInt.SalvageRate = CType(QSSHPNET.VarToHPUnsignedNum(CObj(Me.SalvageRate), 2, 0), Char())
					sQDBIInt.AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate), Char())

					sQDBIInt.AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(CObj(Me.AuditTime), 8, 0), Char())
					sQDBIInt.AuditId = CType(QSSHPNET.VarToHPUnsignedNum(CObj(Me.AuditId), 8, 0), Char())
					sHold = sQDBIInt.AsString
				Catch ex As Exception
					MsgBox("Error in public AsString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				Try

					If Me.DiNo IsNot Nothing Then
						sHPInt.DiNo = CType(QSSHPNET.VBStrToHPStr(Me.DiNo.PadRight(2), 2), Char())
					Else
						sHPInt.DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
					End If
					If Me.CaNo IsNot Nothing Then
						sHPInt.CaNo = CType(QSSHPNET.VBStrToHPStr(Me.CaNo.PadRight(2), 2), Char())
					Else
						sHPInt.CaNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
					End If
					If Me.No IsNot Nothing Then
						sHPInt.No = CType(QSSHPNET.VBStrToHPStr(Me.No.PadRight(4), 4), Char())
					Else
						sHPInt.No = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
					End If
					If Me.Name IsNot Nothing Then
						sHPInt.Name = CType(QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30), Char())
					Else
						sHPInt.Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
					End If
					If Me.NameAbbr IsNot Nothing Then
						sHPInt.NameAbbr = CType(QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8), Char())
					Else
						sHPInt.NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
					End If

					sHPInt.Life = CType(QSSHPNET.VarToHPSignedNum(CObj(Me.Life), 2, 0), Char())

					sHPInt.SalvageRate = CType(QSSHPNET.VarToHPSignedNum(CObj(Me.SalvageRate), 2, 0), Char())

					sHold = sHPInt.AsString
				Catch ex As Exception
					MsgBox("Error in public AsString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try

			End If


			Return sHold
		End Function
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As ASSET_TYPE
			Try
				Dim sHold As New ASSET_TYPE(Nothing)
				Dim sTrimmedUCase As String
				sTrimmedUCase = Trim(UCase(DataFormatString))
				If sTrimmedUCase = "QDBI" Then
					sQDBIInt = sQDBIInt.FromString(str)
					sHold.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
					sHold.CaNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CaNo))
					sHold.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
					sHold.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
					sHold.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
					sHold.Life = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Life), 0), Integer)
					sHold.SalvageRate = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.SalvageRate), 0), Integer)
					sHold.AuditDate = CType(QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate)), Date)
					sHold.AuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0), Integer)
					sHold.AuditId = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditId), 0), Integer)
				Else
					sHPInt = sHPInt.FromString(str)
					sHold.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
					sHold.CaNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CaNo))
					sHold.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
					sHold.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
					sHold.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
					sHold.Life = CType(QSSHPNET.HPSignedNumToVar(New String(sHPInt.Life), 0), Integer)
					sHold.SalvageRate = CType(QSSHPNET.HPSignedNumToVar(New String(sHPInt.SalvageRate), 0), Integer)
				End If
				Return sHold
			Catch ex As Exception
				MsgBox("Error in Public FromString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>ASSET_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End Function

#Region "Interface implementation for Asynchronous Retrieval of the Master files"

		Public Function ObjectToString(ByVal obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
			Return Me.AsString(DataFormatString)
		End Function

		Public Function StringToObject(ByVal str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			Return Me.FromString(str, DataFormatString)
		End Function

#End Region

	End Structure

	Partial Public Structure ASSET_UDF
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean
		Public RefDi As String
		Public IdNo As String
		<ArraySize(4)>
		Public Udf2() As String
		<ArraySize(4)>
		Public Udf6() As String
		<ArraySize(4)>
		Public Udf10() As String

		Public AuditDate As Date
		Public AuditTime As Integer
		Public AuditId As Integer

		Private Shared sHPInt As New HPStruct
		Private Shared sQDBIInt As New QDBIStruct
		Public Sub New(dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
			ReDim Udf2(4)
			ReDim Udf6(4)
			ReDim Udf10(4)
		End Sub
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			Dim iHold As Integer
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					iHold = Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				Try
					iHold = Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If
			Return iHold
		End Function
	End Structure

End Class
