Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports LorroZo.TELTANORNetBase

Imports System.Collections.Generic


Partial Public Class GLDSYS
	
	#Region "Nested Structure Definitions"
	
	
#Region "Structure D_PO_REQ_CHG_LOG"
	
	
    Partial Public Structure D_PO_REQ_CHG_LOG
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


#Region "Private Structures"
		
		
''' <summary>
''' Fixed-width QDBI layout of one change-log record. Every field is a char array of fixed width,
''' and the widths add up to 181 characters. Field order sets each field's position in the record,
''' so moving or resizing one shifts every field after it.
''' </summary>
Private Structure QDBIStruct
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend PochDiNo() As Char
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PochYrNo() As Char
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PochPoNo() As Char
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PochSeqNo() As Char
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PochChgType() As Char
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PochItemNo() As Char
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PochLineNo() As Char
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> Friend PochFromVal() As Char
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> Friend PochToVal() As Char
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PochChgUser() As Char
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PochAuditDate() As Char
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PochAuditTime() As Char
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PochAuditId() As Char
	
	' Convert this structure to a binary form in an ASCII string
	Friend Function AsString() As String
		Try
			' SizeOf gives the size of the unmanaged layout set by the SizeConst widths, not the
			' length of any managed array.
			Dim NumBytesToRead As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
			Dim ByteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
			Dim ArrayPointer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(NumBytesToRead)
			' The record is copied into an unmanaged buffer so its bytes come out in layout order.
			' FreeHGlobal must follow the Copy, because the buffer is not used after that.
			Try
				System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ArrayPointer, True)
				System.Runtime.InteropServices.Marshal.Copy(ArrayPointer, ByteArray, 0, NumBytesToRead)
			Finally
				System.Runtime.InteropServices.Marshal.FreeHGlobal(ArrayPointer)
			End Try
			' Each byte becomes one character, so the string length equals the layout size.
			AsString = ByteArrayToString(ByteArray)
		Catch ex As Exception
			MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
			Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
		End Try
	End Function
	
	' Fill this structure with information from an ASCII string
	Friend Function FromString(ByVal str As String) As QDBIStruct
		Try
			Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
			' PtrToStructure reads the full layout size from this buffer, so a shorter str is
			' first padded with spaces to the length of the layout.
			Dim strPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))
			Dim result As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(strPtr, Me.GetType), QDBIStruct)
			' The buffer is freed only after PtrToStructure has copied its contents into result.
			System.Runtime.InteropServices.Marshal.FreeHGlobal(strPtr)
			FromString = result
		Catch ex As Exception
			MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
			Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
		End Try
	End Function
	
	Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
		Try
			' Return a string equal to the desired size expected (no matter what the conversion does)
			Dim desiredLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
			' A missing array gives a string of spaces of the layout size instead of an error.
			If byteArray Is Nothing Then ByteArrayToString = New String(CChar(Space(1)), desiredLen) : Exit Function
			Dim sb As New System.Text.StringBuilder()
			' Chr maps each byte through the current ANSI code page, so bytes above 127 may not
			' round-trip as the same characters.
			For Each b As Byte In byteArray : sb.Append(Chr(b)) : Next
			ByteArrayToString = sb.ToString()
		Catch ex As Exception
			MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
			Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
		End Try
	End Function
	
	Private Shared Function StringToByteArray(ByVal str As String) As Byte()
		Try
			Dim enc As New System.Text.UnicodeEncoding()
			StringToByteArray = enc.GetBytes(str)
		Catch ex As Exception
			MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
			Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
		End Try
	End Function
	
End Structure
	
#End Region
	
	
	End Structure
	
#End Region
	
#Region "Structure D_PO_REQ_XREF"
	
	
	Partial Public Structure D_PO_REQ_XREF
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		''' <summary>
		''' Tag, ExtraData and IsDirty are never written by either AsString, so they are not stored
		''' in the record.
		''' </summary>
		Public Tag As Object ' Any reference to any object
        Public ExtraData As Dictionary(Of String, Object) ' Dictionary to put any data in that you want, such as serialized JSON or XML data
		' Used to indicate by the application if anything changed.
		Public IsDirty As Boolean ' Application level dirty indicator.
		
		''' <summary>
		''' The parameter is ignored. It exists only so a constructor can be declared, because a
		''' structure cannot declare one without parameters. Every field starts at its default:
		''' strings are Nothing, dates Date.MinValue and numbers 0.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
		
		Public PrxPoRefDist As String ' PrxPoRefDist - PO/Req Xref>Con>PO ref. dist
		Public PrxPoRefYear As String ' PrxPoRefYear - PO/Req Xref>Con>PO ref. year
		Public PrxPoNo As String ' PrxPoNo - PO/Req Xref>Con>PO number
		Public PrxPrRefDist As String ' PrxPrRefDist - PO/Req Xref>Prop>Req ref dist
		Public PrxPrRefYear As String ' PrxPrRefYear - PO/Req Xref>Prop>Req ref. year
		Public PrxPrNo As String ' PrxPrNo - PO/Req Xref>Prop>Req number
		Public PrxZero As String ' PrxZero           - PO/Req Xref   zero filler.
		Public PrxStatus As String ' PrxStatus         - PO/Req Xref    Status
		Public PrxDate As Date ' PrxDate            - PO/Req Xref     Post date
		Public PrxAuditDate As Date ' PrxAuditDate   Audit trail date for this record
		Public PrxAuditId As String ' PrxAuditId     Audit trail User ID for this record
		Public PrxAuditSource As String ' PrxAuditSource - PO/Req Xref    Audit trail source code
		Public PrxAuditTime As Integer ' PrxAuditTime - PO/Req Xref    Audit trail time
	
	
#Region "Private Constants"
		''' <summary>
		''' These are shared buffers. Every instance converts through the same copy, so calls to
		''' AsString or FromString must not overlap across threads.
		''' </summary>
		Private Shared sHPInt As HPStruct ' Create a single static copy of this
		Private Shared sQDBIInt As QDBIStruct ' Create a single static copy of this
#End Region
		
		
#Region "Shared Methods (internal only)"
		
		
#Region "GetSize - Get the size of a structure when stored as a String"
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			' This test trims and upper-cases the name first, as AsString and FromString do. A
			' value such as "qdbi" or "QDBI " gets the QDBI size here and the QDBI layout
			' there.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try : GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt) : Catch ex As Exception : MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_PO_REQ_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()) : Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_PO_REQ_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()) : End Try
			Else
				Try : GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt) : Catch ex As Exception : MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_PO_REQ_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()) : Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_PO_REQ_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()) : End Try
			End If
		End Function
		
#End Region
		
		
#End Region
		
		
		
#Region "Public Methods"
		' Convert this instance to a binary string
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			
			' Any format name other than QDBI, after trimming and upper-casing, selects the HP
			' layout.
			Dim localValue As String = Trim(UCase(DataFormatString))
			If localValue = "QDBI" Then
				Try
					With sQDBIInt
						' A Nothing string is written as spaces of the field width. PadRight fills
						' short values out to the width but never shortens long ones. In QDBI the
						' district is written 3 wide and zero-filled, while the HP layout uses 2.
						If PrxPoRefDist IsNot Nothing Then .PrxPoRefDist = CType(QSSNETBase.QSSHPNET.InflateString(PrxPoRefDist.PadRight(3), 3, "0", FALSE), Char()) Else .PrxPoRefDist = CType(QSSNETBase.QSSHPNET.InflateString(Space(3), 3, "0", FALSE), Char())
						' In QDBI the year takes 4 characters. In the HP layout the same field
						' takes 2.
						If PrxPoRefYear IsNot Nothing Then .PrxPoRefYear = CType(QSSNETBase.QSSHPNET.VBStrToQDBIYear(PrxPoRefYear.PadRight(4), "XXXX"), Char()) Else .PrxPoRefYear = CType(QSSNETBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
						If PrxPoNo IsNot Nothing Then .PrxPoNo = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(PrxPoNo.PadRight(6), 6), Char()) Else .PrxPoNo = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
						If PrxStatus IsNot Nothing Then .PrxStatus = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(PrxStatus.PadRight(2), 2), Char()) Else .PrxStatus = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
						' QDBI stores dates as unsigned numeric text. The HP layout stores them as
						' COMP.
						.PrxDate = CType(QSSNETBase.QSSHPNET.VBDateToHPUnsignedNum(PrxDate), Char())
						.PrxAuditDate = CType(QSSNETBase.QSSHPNET.VBDateToHPUnsignedNum(PrxAuditDate), Char())
						If PrxAuditId IsNot Nothing Then .PrxAuditId = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(PrxAuditId.PadRight(8), 8), Char()) Else .PrxAuditId = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
						If PrxAuditSource IsNot Nothing Then .PrxAuditSource = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(PrxAuditSource.PadRight(8), 8), Char()) Else .PrxAuditSource = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
						' The audit time is written as 8 digits with 0 decimal places.
						.PrxAuditTime = CType(QSSNETBase.QSSHPNET.VarToHPUnsignedNum(PrxAuditTime, 8, 0), Char())
						AsString = sQDBIInt.AsString()
					End With
				Catch ex As Exception
					MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			Else
				Try
					With sHPInt
						If PrxPoRefDist IsNot Nothing Then .PrxPoRefDist = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(PrxPoRefDist.PadRight(2), 2), Char()) Else .PrxPoRefDist = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
						If PrxPoRefYear IsNot Nothing Then .PrxPoRefYear = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(PrxPoRefYear.PadRight(2), 2), Char()) Else .PrxPoRefYear = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
						If PrxPoNo IsNot Nothing Then .PrxPoNo = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(PrxPoNo.PadRight(6), 6), Char()) Else .PrxPoNo = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
						If PrxPrRefDist IsNot Nothing Then .PrxPrRefDist = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(PrxPrRefDist.PadRight(2), 2), Char()) Else .PrxPrRefDist = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
						If PrxPrRefYear IsNot Nothing Then .PrxPrRefYear = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(PrxPrRefYear.PadRight(2), 2), Char()) Else .PrxPrRefYear = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
						If PrxPrNo IsNot Nothing Then .PrxPrNo = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(PrxPrNo.PadRight(6), 6), Char()) Else .PrxPrNo = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        If PrxZero IsNot Nothing Then .PrxZero = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(PrxZero.PadRight(2), 2), Char()) Else .PrxZero = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        If PrxStatus IsNot Nothing Then .PrxStatus = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(PrxStatus.PadRight(2), 2), Char()) Else .PrxStatus = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
						.PrxDate = CType(QSSNETBase.QSSHPNET.VBDateToCOMP(PrxDate), Char())
						.PrxAuditDate = CType(QSSNETBase.QSSHPNET.VBDateToCOMP(PrxAuditDate), Char())
						' The HP audit ID is 4 wide, but QDBI gives it 8. Any truncation of a
						' longer ID is left to VBStrToHPStr.
						If PrxAuditId IsNot Nothing Then .PrxAuditId = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(PrxAuditId.PadRight(4), 4), Char()) Else .PrxAuditId = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
						If PrxAuditSource IsNot Nothing Then .PrxAuditSource = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(PrxAuditSource.PadRight(8), 8), Char()) Else .PrxAuditSource = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
						.PrxAuditTime = CType(QSSNETBase.QSSHPNET.VarToCOMP(PrxAuditTime, 8, 0), Char())
						AsString = sHPInt.AsString()
					End With
				Catch ex As Exception
					MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End If
		End Function
		
		' Fill this instance with information from the string that came from the object above (AsString)
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PO_REQ_XREF
			Try
				' Starting from a new value gives the result its own Tag and ExtraData, with
				' IsDirty False. Fields a format does not carry stay at their defaults; PrxZero,
				' for example, stays Nothing when reading QDBI.
				Dim rtnValue As New D_PO_REQ_XREF(Nothing)
				Dim localValue As String = Trim(UCase(DataFormatString))
				If localValue = "QDBI" Then
					' This overwrites the shared buffer, so its previous contents are lost.
					sQDBIInt = sQDBIInt.FromString(str) ' Fill the structure from the string
					With rtnValue
						' QDBI stores the district 3 wide. DeflateString brings it back to the
						' 2-character form.
						.PrxPoRefDist = QSSNETBase.QSSHPNET.DeflateString(CStr(sQDBIInt.PrxPoRefDist), 2, "0", TRUE) 'PrxPoRefDist - PO/Req Xref>Con>PO ref. dist
						.PrxPoRefYear = QSSNETBase.QSSHPNET.QDBIYearToVBStr(CStr(sQDBIInt.PrxPoRefYear), "XX") 'PrxPoRefYear - PO/Req Xref>Con>PO ref. year
						.PrxPoNo = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.PrxPoNo)) 'PrxPoNo - PO/Req Xref>Con>PO number
						.PrxPrRefDist = QSSNETBase.QSSHPNET.DeflateString(CStr(sQDBIInt.PrxPoRefDist), 2, "0", TRUE) 'PrxPrRefDist - PO/Req Xref>Prop>Req ref dist
						.PrxPrRefYear = QSSNETBase.QSSHPNET.QDBIYearToVBStr(CStr(sQDBIInt.PrxPoRefYear), "XX") 'PrxPrRefYear - PO/Req Xref>Prop>Req ref. year
						.PrxPrNo = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.PrxPoNo)) 'PrxPrNo - PO/Req Xref>Prop>Req number
						.PrxStatus = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.PrxStatus)) 'PrxStatus         - PO/Req Xref    Status
						.PrxDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(CStr(sQDBIInt.PrxDate)) 'PrxDate            - PO/Req Xref     Post date
						.PrxAuditDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(CStr(sQDBIInt.PrxAuditDate)) 'PrxAuditDate   Audit trail date for this record
						.PrxAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.PrxAuditId)) 'PrxAuditId     Audit trail User ID for this record
						.PrxAuditSource = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.PrxAuditSource)) 'PrxAuditSource - PO/Req Xref    Audit trail source code
						.PrxAuditTime = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(CStr(sQDBIInt.PrxAuditTime)) 'PrxAuditTime - PO/Req Xref    Audit trail time
					End With
				Else
					sHPInt = sHPInt.FromString(str) ' Fill the structure from the string
					With rtnValue
						.PrxPoRefDist = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.PrxPoRefDist)) 'PrxPoRefDist - PO/Req Xref>Con>PO ref. dist
						.PrxPoRefYear = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.PrxPoRefYear)) 'PrxPoRefYear - PO/Req Xref>Con>PO ref. year
						.PrxPoNo = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.PrxPoNo)) 'PrxPoNo - PO/Req Xref>Con>PO number
						.PrxPrRefDist = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.PrxPrRefDist)) 'PrxPrRefDist - PO/Req Xref>Prop>Req ref dist
						.PrxPrRefYear = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.PrxPrRefYear)) 'PrxPrRefYear - PO/Req Xref>Prop>Req ref. year
						.PrxPrNo = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.PrxPrNo)) 'PrxPrNo - PO/Req Xref>Prop>Req number
						.PrxZero = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.PrxZero)) 'PrxZero           - PO/Req Xref   zero filler.
						.PrxStatus = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.PrxStatus)) 'PrxStatus         - PO/Req Xref    Status
						.PrxDate = QSSNETBase.QSSHPNET.COMPToVBDate(CStr(sHPInt.PrxDate)) 'PrxDate            - PO/Req Xref     Post date
						.PrxAuditDate = QSSNETBase.QSSHPNET.COMPToVBDate(CStr(sHPInt.PrxAuditDate)) 'PrxAuditDate   Audit trail date for this record
						.PrxAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.PrxAuditId)) 'PrxAuditId     Audit trail User ID for this record
						.PrxAuditSource = QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.PrxAuditSource)) 'PrxAuditSource - PO/Req Xref    Audit trail source code
						.PrxAuditTime = QSSNETBase.QSSHPNET.COMPToVar(CStr(sHPInt.PrxAuditTime)) 'PrxAuditTime - PO/Req Xref    Audit trail time
					End With
				End If
				' Me is left unchanged. Callers must use the returned value.
				FromString = rtnValue
			Catch ex As Exception
				MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
			End Try
		End Function
		
		''' <summary>
		''' obj is ignored. This instance is the one converted.
		''' </summary>
		Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
		
		''' <summary>
		''' The result is a new boxed structure, not this instance.
		''' </summary>
		Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#End Region
		
		
	End Structure
	
#End Region
	
	#End Region ' End nested structures
End Class
